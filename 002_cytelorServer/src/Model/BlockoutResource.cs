/*
 * Plain data class pairing an integer start with an integer duration.
 */
namespace cytelor.Server.Model
{
    public class BlockoutResource
    {
        public int start { get; set; }
        public int duration { get; set; }
    }
}
