namespace AlneBex.ServiceModel.Http.Requests
{
    /// <summary>
    /// A request sent over the HTTP relay; its class (or one of its interfaces) carries the
    /// RequestRoute it is posted to.
    /// </summary>
    public interface IRestRequest
    {
    }
}
