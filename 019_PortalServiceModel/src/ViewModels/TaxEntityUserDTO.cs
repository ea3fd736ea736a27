namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// The link between a portal user (by email) and a tax entity the user may see.
    /// </summary>
    public class TaxEntityUserDTO
    {
        public int TaxEntity_ID { get; set; }
        public string Email { get; set; }
    }
}
