// Stand-in for openstack.net's cloud files (a cloud object store not to be had here). The account
// signs in through CloudIdentityProvider, and its store is the folder %TEMP%/CloudFiles/<Username>:
// a container is a folder in it, an object a file in that folder (a "/" in the object name a
// subfolder). Whoever stands in for the uploading side puts the files there.
using System;
using System.IO;
using System.Linq;
using net.openstack.Core.Domain;
using net.openstack.Core.Providers;

namespace net.openstack.Providers.Rackspace
{
    public class CloudIdentityProvider
    {
        private readonly CloudIdentity _identity;

        public CloudIdentityProvider(CloudIdentity defaultIdentity)
        {
            _identity = defaultIdentity;
        }

        /// <summary>
        /// Signs in: an account without a user name or API key is refused. Returns the account's
        /// store folder.
        /// </summary>
        internal string Authenticate()
        {
            if (_identity == null || string.IsNullOrEmpty(_identity.Username) || string.IsNullOrEmpty(_identity.APIKey))
                throw new InvalidOperationException("The cloud identity needs a user name and an API key.");

            return Path.Combine(Path.GetTempPath(), "CloudFiles", _identity.Username);
        }
    }

    public class CloudFilesProvider : IObjectStorageProvider
    {
        private readonly CloudIdentityProvider _identityProvider;

        public CloudFilesProvider(CloudIdentityProvider identityProvider)
        {
            _identityProvider = identityProvider;
        }

        public void GetObject(string container, string objectName, Stream outputStream, int chunkSize = 65536)
        {
            var file = Path.Combine(new[] { _identityProvider.Authenticate(), container }.Concat(objectName.Split('/')).ToArray());
            if (!File.Exists(file))
                throw new FileNotFoundException($"The object '{objectName}' is not in container '{container}'.", objectName);

            using (var input = File.OpenRead(file))
            {
                var buffer = new byte[chunkSize];
                int read;
                while ((read = input.Read(buffer, 0, buffer.Length)) > 0)
                    outputStream.Write(buffer, 0, read);
            }
        }
    }
}
