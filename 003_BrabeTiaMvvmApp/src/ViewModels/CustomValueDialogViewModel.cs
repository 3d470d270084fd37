/*
 * Dialog that shows one caller-supplied list item for editing and returns its long value, or
 * long.MinValue when closed without adding.
 */
namespace BrabeTia.MvvmApp.ViewModels
{
    using BrabeTia.MvvmApp.Models.ListModels;
    using GaltaLio.Resources;
    using System.Collections.Generic;

    public class CustomValueDialogViewModel : BaseDialogViewModel<IValuedListItem<long>, long>
    {
        private ICollection<ListItemModel> _generalGroup;
        public ICollection<ListItemModel> GeneralGroup
        {
            get { return _generalGroup; }
            set { SetProperty(ref _generalGroup, value); }
        }
        private ListItemModel _customListItem;

        public CustomValueDialogViewModel()
        {
            Title = Resource.DialogCustomValueHeader;
            GeneralGroup = new List<ListItemModel>();
        }

        public override void Prepare(IValuedListItem<long> parameter)
        {
            // Requires a ListItemModel, because the as cast yields null for any other
            // IValuedListItem<long>.
            _customListItem = parameter as ListItemModel;
            // Mutates the caller's item so it appears and is editable whatever state it arrived
            // in.
            _customListItem.IsVisible = true;
            _customListItem.IsEnabled = true;
            GeneralGroup.Add(_customListItem);
        }

        public async void AddCommand()
        {
            await CloseCommand((_customListItem as IValuedListItem<long>).Value);
        }

        /// <summary>
        /// Hides the inherited parameterless close and returns long.MinValue instead of default 0,
        /// so an entered 0 stays distinguishable.
        /// </summary>
        public async void CloseCommand()
        {
            await CloseCommand(long.MinValue);
        }
    }
}
