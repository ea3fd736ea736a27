namespace AlneBex.ServiceModel.Transport.OMX.Data_Classes
{
    /// <summary>
    /// The kinds of contact record a refresh can name: the contact itself, its alternate
    /// contacts and its dependents (as LinqLayer's IndividualContactName.ContactType).
    /// </summary>
    public enum ContactType
    {
        Alternate,
        Dependent,
        Contact
    }

    /// <summary>
    /// The kinds of task record a refresh can name: to-dos and calls.
    /// </summary>
    public enum TaskType
    {
        ToDo,
        Call
    }
}
