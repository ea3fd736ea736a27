using System.IO;
using Common.Logging;
using LinqLayer;
using net.openstack.Core.Domain;
using net.openstack.Core.Providers;
using AlneBex.DAL.Optimizations;

namespace QueueHandler.Module.Services
{
    /// <summary>
    /// Reads objects from the eSignature container in object storage.
    /// </summary>
    public class RackSpaceCloudService : IRackSpaceCloudService
    {
        #region Private Fields

        private readonly IObjectStorageProvider _store;
        private readonly ILog _logger;

        private static readonly string ESignatureCloudContainer = "eSignatureFileContainer";

        #endregion

        #region Constructors

        public RackSpaceCloudService(IObjectStorageProvider store, ILoggerFactoryAdapter loggerFactory)
        {
            _store = store;
            _logger = loggerFactory.GetLogger(GetType());
        }
        #endregion

        /// <summary>
        /// Retrieves a stream from a file stored in the rackspace cloud.
        /// </summary>
        /// <param name="objectName">The filename of the object we are trying to retrieve.</param>
        public MemoryStream GetObjectStream(string objectName)
        { 
            // The caller owns the returned stream and must dispose it.
            var memoryStream = new MemoryStream();

            // The whole object is buffered in memory using 65536-byte chunks, so large files cost
            // an equal amount of RAM.
            _store.GetObject(ESignatureCloudContainer,
                                                    objectName,
                                                    memoryStream,
                                                    65536);
            // The position is reset to the start because the download leaves it at the end, and
            // readers would otherwise see an empty stream.
            memoryStream.Position = 0;
            return memoryStream;
        }
    }
}
