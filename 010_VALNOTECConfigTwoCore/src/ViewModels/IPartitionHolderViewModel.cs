/*
 * Lets views work with any view model that exposes partition summaries and navigates from a
 * partition entry.
 */
namespace VALNOTEC.Config.Two.Core.ViewModels
{
    using System.Collections.Generic;
    using Models.ListModels;

    public interface IPartitionHolderViewModel
    {
        IList<ListItemPartitionModel> PartitionsInfo { get; set; }

        void NavigateConnectedPartitionCommand(object element);
    }
}
