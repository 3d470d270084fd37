/*
 * A checkable list row whose check flag also drives the visibility of its child items. Checked and
 * CheckedObservable share one backing field. Each of their setters announces the other property,
 * copies the new value onto every child's IsVisible, and invokes ChangeStateAction only when the
 * value really changed. CheckedState writes the field with none of these effects. UpdateButtonText
 * derives the toggle caption from the children's IsEnabled flags.
 */
using System.Linq.Expressions;
using GaltaLio.Resources;
using MvvmCross.ViewModels;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class CheckableListItemModel : ListItemModel, ICheckableListItem
    {
        protected bool _checked;
        private bool _isReadOnly;
        private bool _isInactive;
        private string _toggleButtonText;

        public bool CheckedObservable
        {
            set
            {
                // diff is taken before SetProperty overwrites the field, so it records whether the
                // value changed. Children are updated even when it did not.
                var diff = _checked != value;
                SetProperty(ref _checked, value);
                RaisePropertyChanged(() => Checked);

                foreach (var e in Items)
                    e.IsVisible = value;

                if (diff)
                    ChangeStateAction?.Invoke();
            }

            get => _checked;
        }

        public bool Checked
        {
            // Reads false while the row itself is hidden, even if the stored flag is true.
            // CheckedObservable returns the raw flag.
            get => IsVisible && _checked;
            set
            {
                var diff = _checked != value;
                SetProperty(ref _checked, value);
                RaisePropertyChanged(() => CheckedObservable);

                foreach (var e in Items)
                    e.IsVisible = value;

                if (diff)
                    ChangeStateAction?.Invoke();
            }
        }

        public bool CheckedState
        {
            get => _checked;
            // Bypasses SetProperty, so bindings are not notified, children keep their visibility
            // and ChangeStateAction is not called.
            set { _checked = value; }
        }

        public bool IsReadOnly
        {
            get => _isReadOnly;
            set => SetProperty(ref _isReadOnly, value);
        }

        public bool IsInactive
        {
            get => _isInactive;
            set => SetProperty(ref _isInactive, value);
        }

        public string ToggleButtonText
        {
            get => _toggleButtonText;
            set => SetProperty(ref _toggleButtonText, value);
        }

        public void UpdateButtonText()
        {
            var allEnabled = false;
            if (Items != null)
            {
                allEnabled = true;
                foreach (var item in Items)
                {
                    if (!item.IsEnabled)
                        allEnabled = false;
                }
            }

            // An empty Items list leaves allEnabled true and gives an empty caption. A null list
            // gives the SelectedEvents text, as does any disabled child.
            ToggleButtonText = allEnabled ? "" : Resource.SelectedEvents;
        }

        public override bool IsVisible
        {
            get => _isVisible;
            set
            {
                SetProperty(ref _isVisible, value);
                //Wyswietlanie w zaleznosci od parenta
                if (Items != null && (_checked || !value))
                {
                    // Children follow the parent only when it is checked or being hidden. Hiding
                    // always hides them, but showing an unchecked parent leaves them as they were.
                    foreach (var e in Items)
                        e.IsVisible = value;
                }
            }
        }
    }
}
