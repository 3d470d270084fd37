/*
 * Adds a lower handle to the long slider. Every setter clamps to Min and Max and then keeps the
 * two handles from crossing. Each handle has a plain property that reads 0 while hidden and an
 * Observable property that reads the raw field. Setting either one notifies its twin and fires
 * ChangeStateAction.
 */
namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class RangeSliderListItemModel : SliderListItemModel, IValuedRangedListItem<long>
    {
        private long _lowerValue;

        public long LowerValue
        {
            get => IsVisible ? _lowerValue : 0;
            set
            {
                if (value < Min)
                {
                    value = Min;
                }

                if (value > Max)
                {
                    value = Max;
                }

                // Clamped against the upper value after the range checks. For example, with Min 0,
                // Max 10 and Value 4, setting 9 stores 4.
                if (value > _value)
                {
                    value = _value;
                }

                SetProperty(ref _lowerValue, value);
                RaisePropertyChanged(() => ObservableLowerValue);
                ChangeStateAction?.Invoke();
            }
        }

        public long ObservableLowerValue
        {
            // Always returns the stored field, even while hidden.
            get => _lowerValue;
            set
            {
                if (value < Min)
                {
                    value = Min;
                }

                if (value > Max)
                {
                    value = Max;
                }

                if (value > _value)
                {
                    value = _value;
                }

                SetProperty(ref _lowerValue, value);
                RaisePropertyChanged(() => LowerValue);
                ChangeStateAction?.Invoke();
            }
        }

        /// <summary>
        /// Hides the base Value with new; a call through a SliderListItemModel reference reaches
        /// the base setter, which ignores LowerValue. Both setters share the inherited _value
        /// field.
        /// </summary>
        public new long Value
        {
            get => IsVisible ? _value : 0;
            set
            {
                if (value < Min)
                {
                    value = Min;
                }

                if (value > Max)
                {
                    value = Max;
                }

                // With LowerValue 3, setting 1 stores 3.
                if (value < _lowerValue)
                {
                    value = _lowerValue;
                }

                SetProperty(ref _value, value);
                RaisePropertyChanged(() => ObservableValue);
                ChangeStateAction?.Invoke();
            }
        }

        public new long ObservableValue
        {
            // Returns the raw field whatever IsVisible is.
            get => _value;
            set
            {
                if (value < Min)
                {
                    value = Min;
                }

                if (value > Max)
                {
                    value = Max;
                }

                if (value < _lowerValue)
                {
                    value = _lowerValue;
                }

                SetProperty(ref _value, value);
                RaisePropertyChanged(() => Value);
                ChangeStateAction?.Invoke();
            }
        }
    }
}
