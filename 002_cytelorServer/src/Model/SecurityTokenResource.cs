/*
 * Plain data class holding an access token string and an integer expires_in.
 */
namespace cytelor.Server.Model
{
    public class SecurityTokenResource
    {
        public string access_token { get; set; }
        public int expires_in { get; set; }
    }
}
