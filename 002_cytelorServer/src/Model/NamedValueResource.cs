/*
 * Plain data class pairing an integer id with a string name.
 */
namespace cytelor.Server.Model
{
    public class NamedValueResource
    {
        public int id { get; set; }
        public string name { get; set; }
    }
}
