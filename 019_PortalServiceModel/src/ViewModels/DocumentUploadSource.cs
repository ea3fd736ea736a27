/*
 * Tells whether a document was uploaded by staff or by an end user.
 */
namespace PortalServiceModel.ViewModels
{
    public enum DocumentUploadSource
    {
        Staff,
        EndUser
    }
}
