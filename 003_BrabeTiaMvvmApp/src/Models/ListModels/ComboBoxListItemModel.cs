/*
 * A list row holding a combo box selection. Assigning ComboBoxItems selects the first entry, or
 * null. Every SelectedItem assignment keeps the previous selection, recomputes SelectedIndex from
 * the list, announces the derived properties and invokes ChangeStateAction. SelectedItem falls
 * back to the hint text when nothing is chosen, while SelectedItemObservable and Validates look at
 * the raw selection.
 */
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Linq.Expressions;
using BrabeTia.MvvmApp.Converters;
using GaltaLio.Resources;
using MvvmCross.ViewModels;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class ComboBoxListItemModel : ListItemModel
    {
        public ComboBoxListItemModel()
        {
            EmptyListText = Resource.TextHint;
        }

        public string EmptyListText { get; set; }

        public IList<object> ComboBoxItems
        {
            get => _comboBoxItems;
            set
            {
                SetProperty(ref _comboBoxItems, value);
                // Resets the selection on every list replacement. A null list gives a null
                // selection, so the hint text shows.
                SelectedItem = _comboBoxItems?.FirstOrDefault();
            }
        }

        public int SelectedIndex
        {
            get => _selectedIndex;
            set => SetProperty(ref _selectedIndex, value);
        }

        public object LastSelectedItem => _lastSelectedItem;

        public object SelectedItem
        {
            get => _selectedItem ?? EmptyListText;
            set
            {
                // Must run before _selectedItem is overwritten, so that LastSelectedItem holds the
                // previous value.
                SetProperty(ref _lastSelectedItem, _selectedItem);
                SetProperty(ref _selectedItem, value);
                RaisePropertyChanged(() => SelectedItemObservable);

                // Writes the field directly, so the SelectedIndex setter is bypassed and
                // notification is raised by hand. A value not in the list gives IndexOf's -1, and
                // a null list also gives -1.
                _selectedIndex = ComboBoxItems?.IndexOf(value) ?? -1;
                RaisePropertyChanged(() => SelectedIndex);
                ChangeStateAction?.Invoke();
            }
        }

        public object SelectedItemObservable => _selectedItem;

        public override bool Validates => _selectedItem != null;

        /// <summary>
        /// Empties the list and the selection without going through the SelectedItem setter.
        /// ChangeStateAction is therefore not invoked and LastSelectedItem is kept.
        /// </summary>
        public void ClearComboBoxItems()
        {
            SetProperty(ref _comboBoxItems, new List<object>());
            SetProperty(ref _selectedItem, null);
            RaisePropertyChanged(() => ComboBoxItems);
            RaisePropertyChanged(() => SelectedItem);
            RaisePropertyChanged(() => SelectedItemObservable);
            _selectedIndex = -1;
            RaisePropertyChanged(() => SelectedIndex);
        }

        #region Fields

        private IList<object> _comboBoxItems = new List<object>();
        private int _selectedIndex;
        private object _lastSelectedItem;
        private object _selectedItem;

        public override string ToSearchingString()
        {
            var orig = base.ToSearchingString();
            var enumDescConverter = new EnumDescriptionToStringConverter();
            // The raw selection, not the hint text, is converted, and it is appended after a colon
            // to the base search text.
            var name = enumDescConverter.Convert(_selectedItem, null, null, CultureInfo.CurrentCulture);
            return $"{orig}: {name}";
        }

        #endregion
    }
}
