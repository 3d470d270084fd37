/*
 * Extends the double slider with a lower handle. Each setter clamps to Min and Max and then
 * against the other handle. Each handle has two properties: the plain one reads 0 while hidden,
 * and the Observable one always reads the stored field. Setting either one notifies its twin and
 * fires ChangeStateAction.
 */
namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class RangeSliderFloatingListItemModel : SliderFloatingListItemModel, IValuedRangedListItem<double>
    {
        private double _lowerValue;

        public double LowerValue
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

                // The lower value is clamped last, against the upper value. For example, with Min
                // 0, Max 100 and Value 40, setting 70 stores 40.
                if (value > _value)
                {
                    value = _value;
                }

                SetProperty(ref _lowerValue, value);
                RaisePropertyChanged(() => ObservableLowerValue);
                ChangeStateAction?.Invoke();
            }
        }

        /// <summary>
        /// Same clamping as LowerValue, but the getter ignores IsVisible so the bound control keeps
        /// its position while hidden.
        /// </summary>
        public double ObservableLowerValue
        {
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
        /// Hides the base Value with new, so a call through a SliderFloatingListItemModel reference
        /// reaches the base setter, which does not check LowerValue. Both setters share the
        /// inherited _value field.
        /// </summary>
        public new double Value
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

                // The upper value cannot drop below the lower one; with LowerValue 20, setting 5
                // stores 20.
                if (value < _lowerValue)
                {
                    value = _lowerValue;
                }

                SetProperty(ref _value, value);
                RaisePropertyChanged(() => ObservableValue);
                ChangeStateAction?.Invoke();
            }
        }

        /// <summary>
        /// Same clamping as Value, but the getter always returns the stored field, even while
        /// hidden.
        /// </summary>
        public new double ObservableValue
        {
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
