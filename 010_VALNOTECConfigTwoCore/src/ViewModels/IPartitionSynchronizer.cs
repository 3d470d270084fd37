using GaltaLio.Domain.Device;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// A page that rebuilds its partition lists after the partitions changed.
    /// </summary>
    public interface IPartitionSynchronizer
    {
        void RefreshPartitions(IDevice device, bool validates = true);
    }
}
