namespace AlneBex.Client.Initialization
{
    /// <summary>
    /// A plug-in module's start and stop; the service resolves every subclass it finds and
    /// initializes it once messaging is up.
    /// </summary>
    public abstract class OTXModuleInitializer
    {
        public abstract void Initialize();

        public abstract void Uninitialize();
    }
}
