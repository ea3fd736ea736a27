// Stand-in for openstack.net (not served here): the account a cloud files store is reached with.
namespace net.openstack.Core.Domain
{
    public class CloudIdentity
    {
        public string Username { get; set; }

        public string APIKey { get; set; }
    }
}
