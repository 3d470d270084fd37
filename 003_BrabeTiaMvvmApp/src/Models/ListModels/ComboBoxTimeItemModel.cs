/*
 * Drives a combo box of time choices in which one entry opens a dialog for a custom duration. The
 * chosen value lives either in the selected item, which is looked up through TimeElementFactory,
 * or in CustomValue as a TimeValue in CustomValueType units. When the value is read, CustomValue
 * wins over the selected item. Setting SelectedItem goes through CustomValue, which turns any
 * value matching a list entry into a plain selection via SetSelectedValueTo. LoadValueFrom maps a
 * raw number to an exact entry, or else to the custom entry with a clamped custom value.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Converters;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Factories;
using GaltaLio.Models;
using GaltaLio.Resources;
using MvvmCross;
using MvvmCross.Navigation;
using MvvmCross.ViewModels;
using static GaltaLio.Models.TimeValue;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class ComboBoxTimeItemModel : ListItemModel
    {
        protected IMvxNavigationService _navigationService { get; }

        private IList<object> _comboBoxItems;
        private bool _unknownValue;

        /// <summary>
        /// Holds the selection from before the latest SelectedItem assignment. It is restored when
        /// the custom dialog is cancelled and no custom value is set.
        /// </summary>
        private object _lastSelectedItem;
        private object _selectedItem;
        /// <summary>
        /// Holds a value that matches no entry in ComboBoxItems. SetSelectedValueTo clears it
        /// unless removeCustom is false.
        /// </summary>
        private object _customValue;

        public TimeValue SelectedValue
        {
            get
            {
                // A hidden item reports zero seconds instead of its selection.
                if (!IsVisible)
                {
                    return new TimeValue(TimeType.SEC, 0);
                }

                if (CustomValue is TimeValue time)
                {
                    return time;
                }

                if (!(SelectedItem is TimeElement timeElement))
                {
                    return null;
                }

                return TimeElementFactory.TimeValues[timeElement];
            }
        }

        public TimeValue SelectedValueInCustomValueType => SelectedValue.AsTimeType(CustomValueType);

        /// <summary>
        /// Works like SelectedValue but ignores IsVisible, so bindings keep showing the real choice
        /// while the item is hidden.
        /// </summary>
        public TimeValue SelectedValueObservable
        {
            get
            {
                if (CustomValue is TimeValue valueCustom)
                {
                    return valueCustom;
                }

                if (!(SelectedItem is TimeElement timeElement))
                {
                    return null;
                }

                return TimeElementFactory.TimeValues[timeElement];
            }
        }

        public TimeValue SelectedValueObservableInCustomValueType
            => SelectedValueObservable.AsTimeType(CustomValueType);

        public object SelectedValueTimeElementObservable
        {
            get
            {
                var timeElement = TimeElementFactory.GetTimeElement(SelectedValueObservable);
                // Falls back to the raw custom value when no list element matches.
                return timeElement != TimeElement.UNKNOWN
                    ? timeElement
                    : CustomValue;
            }
        }

        /// <summary>
        /// Selecting an item equal to this one opens the custom value dialog instead of storing the
        /// item.
        /// </summary>
        public object CustomListItem { get; set; } = TimeElement.CUSTOM;

        public TimeType CustomValueType { get; set; } = TimeType.MIN;

        public IList<object> ComboBoxItems
        {
            get => _comboBoxItems;
            set
            {
                SetProperty(ref _comboBoxItems, value);
                // Replacing the list selects its first entry through the SelectedItem setter, or
                // null for an empty list. A first entry equal to CustomListItem therefore opens
                // the dialog.
                SelectedItem = _comboBoxItems?.FirstOrDefault();
            }
        }

        public bool UnknownValue
        {
            get => _unknownValue;
            set => SetProperty(ref _unknownValue, value);
        }

        public object SelectedItem
        {
            get => _selectedItem;
            set
            {
                // Saves the previous selection before anything changes. This setter does not store
                // the new selection itself; only SetSelectedValueTo writes it, reached from
                // CustomValue when the value matches a list entry.
                SetProperty(ref _lastSelectedItem, _selectedItem);
                if (Equals(value, CustomListItem))
                {
                    // The dialog method is async void, so this setter returns before the dialog
                    // closes.
                    DisplayCustomValueDialog();
                }
                else
                {
                    CustomValue = value;
                }

                RaisePropertyChanged(() => SelectedValueObservable);
                RaisePropertyChanged(() => SelectedValueTimeElementObservable);
            }
        }

        public object CustomValue
        {
            get => _customValue;
            set
            {
                // Maps the value to a list element: a TimeValue goes through the factory, a
                // TimeElement is used as is, and anything else stays UNKNOWN. For example, a
                // TimeValue that maps to an element in ComboBoxItems becomes a plain selection,
                // and _customValue is cleared.
                var timeElement = TimeElement.UNKNOWN;
                if (value is TimeValue timeValue)
                {
                    timeElement = TimeElementFactory.GetTimeElement(timeValue);
                }

                if (value is TimeElement valueTimeElement)
                {
                    timeElement = valueTimeElement;
                }

                if (ComboBoxItems.Contains(timeElement))
                {
                    SetSelectedValueTo(timeElement);
                    RaisePropertyChanged(() => SelectedValueObservable);
                    RaisePropertyChanged(() => SelectedValueTimeElementObservable);
                    ChangeStateAction?.Invoke();
                    return;
                }

                SetProperty(ref _customValue, value);
                RaisePropertyChanged(() => SelectedValueObservable);
                RaisePropertyChanged(() => SelectedValueTimeElementObservable);
                ChangeStateAction?.Invoke();
            }
        }

        public IValuedListItem<long> CustomValueSelector { get; set; }

        public ComboBoxTimeItemModel()
        {
            // The MvvmCross IoC container must be set up before this model is constructed.
            _navigationService = Mvx.IoCProvider.Resolve<IMvxNavigationService>();
        }

        private async void DisplayCustomValueDialog()
        {
            if (CustomValueSelector != null && SelectedValue != null)
            {
                // Preloads the dialog with the current value in CustomValueType units. The cast to
                // long drops any fraction.
                CustomValueSelector.Value = (long) SelectedValue.AsTimeType(CustomValueType).Value;
            }
            var customValueDialogViewModel = Mvx.IoCProvider.IoCConstruct<CustomValueDialogViewModel>();
            // Without a selector, no dialog is shown and long.MinValue is used, which is handled
            // the same as a cancel.
            var value = CustomValueSelector == null
                ? long.MinValue
                : await _navigationService.Navigate(customValueDialogViewModel, CustomValueSelector);
            // A cancel with no earlier custom value restores the previous selection. If a custom
            // value exists, the next branch re-applies the selector's ObservableValue. The
            // navigation result is used only for this check.
            if (value == long.MinValue && _customValue == null)
            {
                SetSelectedValueTo(_lastSelectedItem);
            }
            else if (CustomValueSelector != null)
            {
                CustomValue = new TimeValue(CustomValueType, CustomValueSelector.ObservableValue);
            }
        }

        public async void SetSelectedValueTo(object value, bool removeCustom = true)
        {
            // Passing through null with two notifications makes the bound control see real changes
            // even when value equals the current item.
            SetProperty(ref _selectedItem, null);
            await RaisePropertyChanged(() => SelectedItem);
            SetProperty(ref _selectedItem, value);
            await RaisePropertyChanged(() => SelectedItem);

            if (removeCustom)
            {
                SetProperty(ref _customValue, null);
                await RaisePropertyChanged(() => CustomValue);
            }

            // Every call clears UnknownValue, whatever value is selected.
            SetProperty(ref _unknownValue, false);
            await RaisePropertyChanged(() => UnknownValue);
        }

        public void LoadValueFrom(double value, bool displayWrongValue = false)
        {
            // Treats value as being in CustomValueType units.
            LoadValueFrom(CustomValueType, value, displayWrongValue);
        }

        public void LoadValueFrom(TimeType timeType, double value, bool displayWrongValue = false)
        {
            // Only TimeElement entries take part in matching; other objects in the list are
            // ignored.
            var items = ComboBoxItems.OfType<TimeElement>().ToList();
            if (!items.Any())
            {
                SetSelectedValueTo(null);
            }

            var nearestTimeElement =
                TimeElementFactory.GetNearestTimeElement(items, timeType, value, out var exactValue);
            if (exactValue) // value exists in items
            {
                SetSelectedValueTo(nearestTimeElement);
            }
            else
            {
                // SetSelectedValueTo bypasses the SelectedItem setter, so choosing CustomListItem
                // here does not open the dialog.
                SetSelectedValueTo(displayWrongValue ? nearestTimeElement : CustomListItem);
                if (CustomValueSelector is IValuedBorderedListItem<long> customValueSelector)
                {
                    // Converts to CustomValueType before clamping to the selector's bounds, e.g.
                    // 500 with Max 300 becomes 300.
                    value = new TimeValue(timeType, value).AsTimeType(CustomValueType).Value;
                    // The lower bound clamps the same way; for example, with Min 1 a converted 0
                    // becomes 1.
                    if (value < customValueSelector.Min)
                    {
                        value = customValueSelector.Min;
                    }

                    if (value > customValueSelector.Max)
                    {
                        value = customValueSelector.Max;
                    }

                    // If this TimeValue maps to an element in ComboBoxItems, the CustomValue
                    // setter selects that element instead of storing it.
                    CustomValue = new TimeValue(CustomValueType, value);
                }

                // True only when the shown nearest entry is not an exact match.
                UnknownValue = displayWrongValue;
            }
        }

        public override string ToSearchingString()
        {
            var itemText = base.ToSearchingString();
            var converter = new EnumDescriptionToStringConverter();
            // Formats the effective value with the enum description converter, so a hidden item
            // formats zero seconds.
            var valueText = converter.Convert(SelectedValue, null, null, System.Globalization.CultureInfo.CurrentCulture);
            return $"{itemText}: {valueText}";
        }
    }
}
