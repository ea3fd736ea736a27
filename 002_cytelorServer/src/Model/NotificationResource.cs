/*
 * Plain data class carrying only a type string for a notification.
 */
namespace cytelor.Server.Model
{
    public class NotificationResource
    {
        public string type { get; set; }
    }
}
