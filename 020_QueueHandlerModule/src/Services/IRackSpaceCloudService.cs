using System.IO;

namespace QueueHandler.Module.Services
{
    public interface IRackSpaceCloudService
    {
        /// <summary>
        /// Returns the object's content in a MemoryStream, read synchronously.
        /// </summary>
        MemoryStream GetObjectStream(string objectName);
    }
}
