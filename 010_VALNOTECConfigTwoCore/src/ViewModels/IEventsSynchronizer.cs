namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// A page whose monitoring events are written back to the configuration, in SynchronizeOrder.
    /// </summary>
    public interface IEventsSynchronizer
    {
        int SynchronizeOrder { get; }

        void SynchronizeEvents();
    }
}
