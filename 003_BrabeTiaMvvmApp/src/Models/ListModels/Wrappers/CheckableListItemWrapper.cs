/*
 * Pairs a list item with a selection flag whose setter drives the item's IsEnabled state and then
 * calls ChangeStateAction.
 */
using MvvmCross.ViewModels;
using System;

namespace BrabeTia.MvvmApp.Models.ListModels.Wrappers
{
    public class CheckableListItemWrapper : MvxNotifyPropertyChanged
    {
        #region properties

        private ListItemModel _listItem;

        public ListItemModel ListItem
        {
            get => _listItem;
            set => SetProperty(ref _listItem, value);
        }

        private bool _isSelected;

        public bool IsSelected
        {
            get => _isSelected;
            set
            {
                // The lines after SetProperty run even when the flag did not change, so setting
                // the same value still re-applies IsEnabled and fires ChangeStateAction.
                SetProperty(ref _isSelected, value);
                if (ListItem != null) ListItem.IsEnabled = _isSelected;
                ChangeStateAction?.Invoke();
            }
        }

        public Action ChangeStateAction { get; set; }

        #endregion properties

        public CheckableListItemWrapper(ListItemModel listItemModel)
        {
            ListItem = listItemModel;
        }
    }
}
