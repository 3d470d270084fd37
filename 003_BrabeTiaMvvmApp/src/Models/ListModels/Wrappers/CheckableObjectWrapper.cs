/*
 * Pairs any object with a selection flag for checkable lists; both raise change notification, and
 * unlike CheckableListItemWrapper, selecting has no effect on the content.
 */
using MvvmCross.ViewModels;

namespace BrabeTia.MvvmApp.Models.ListModels.Wrappers
{
    public class CheckableObjectWrapper : MvxNotifyPropertyChanged
    {
        #region properties

        private object _content;
        public object Content
        {
            get => _content;
            set => SetProperty(ref _content, value);
        }

        private bool _isSelected;

        public bool IsSelected
        {
            get => _isSelected;
            set => SetProperty(ref _isSelected, value);
        }

        #endregion properties

        public CheckableObjectWrapper(object content)
        {
            Content = content;
        }
    }
}
