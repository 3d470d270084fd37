using System.Collections.Generic;
using VALNOTEC.Config.Two.Core.Models.ListModels;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
    /// <summary>
    /// An element that shows a summary of the partitions it belongs to.
    /// </summary>
    public interface IPartitionDisplayer
    {
        IList<ListItemPartitionModel> PartitionInfo { get; set; }
    }
}
