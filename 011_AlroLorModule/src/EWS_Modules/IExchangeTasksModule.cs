namespace AlroLor.Module.EWS_Modules
{
    /// <summary>The task module has no calls yet (see ExchangeTasksModule).</summary>
    public interface IExchangeTasksModule
    {
    }
}
