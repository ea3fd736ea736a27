namespace AlroLor.Module.Data_Classes
{
    /// <summary>
    /// A mailbox appointment's subject split at its first "~": the contact before it, the subject
    /// after it.
    /// </summary>
    public class AppointmentDetails
    {
        public string Contact { get; set; }
        public string Subject { get; set; }
    }
}
