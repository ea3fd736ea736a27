namespace PortalServiceModel.Classes
{
    /// <summary>
    /// One entry of an object's history on the portal (IActivity.History).
    /// </summary>
    public class Activity
    {
    }
}
