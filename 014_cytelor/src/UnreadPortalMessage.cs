/*
 * Plain data holder for a portal message, with sender and recipient IDs and a reference object
 * string and ID.
 */
namespace cytelor
{
    public class UnreadPortalMessage
    {
        public int id { get; set; }
        public string message { get; set; }
        public int sent_to_id { get; set; }
        public int sent_from_id { get; set; }
        public string reference_object { get; set; }
        public int reference_id { get; set; }
    }
}
