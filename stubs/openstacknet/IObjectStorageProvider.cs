// Stand-in for openstack.net (not served here): reading an object out of object storage.
using System.IO;

namespace net.openstack.Core.Providers
{
    public interface IObjectStorageProvider
    {
        /// <summary>Copies the object's content into outputStream, chunkSize bytes at a time.</summary>
        void GetObject(string container, string objectName, Stream outputStream, int chunkSize = 65536);
    }
}
