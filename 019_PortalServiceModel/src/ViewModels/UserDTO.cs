namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// A portal user of the firm, known by email address.
    /// </summary>
    public class UserDTO
    {
        public int ID { get; set; }
        public string Email { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
    }
}
