using System.IO;

namespace QueueHandler.Module.Services
{
    public interface IRackSpaceCloudService
    {
        /// <summary>
        /// Despite its name this returns a MemoryStream synchronously, not a task.
        /// </summary>
        MemoryStream GetObjectStreamAsync(string objectName);
    }
}
