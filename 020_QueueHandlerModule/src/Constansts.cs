namespace QueueHandler.Module
{
    /// <summary>
    /// Binding names the queue processors' constructors ask for with [Named]. The scheduler builds
    /// the processors itself and hands them its own module, cloud service and transport listener.
    /// </summary>
    public static class Constansts
    {
        public const string IOC_NAMED_QUEUEJOBSMODULE = "QueueJobsModule";
        public const string IOC_NAMED_RACKSPACECLOUDSERVICE = "RackSpaceCloudService";
        public const string IOC_NAMED_PROCESSORTRANSPORTLISTENER = "ProcessorTransportListener";
    }
}
