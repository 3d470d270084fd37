/*
 * A slider item holding a long. Value and ObservableValue share one field clamped to the range
 * from Min to Max. Value reads 0 while hidden, and each setter notifies its twin and fires
 * ChangeStateAction. The item also holds step and tick sizes, a suffix joined to its own Text, and
 * a ValueRestored callback that publishes a snackbar alert through the MvvmCross messenger.
 */
using System;
using BrabeTia.MvvmApp.Messages;
using GaltaLio.Factories;
using GaltaLio.Resources;
using MvvmCross;
using MvvmCross.Plugin.Messenger;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class SliderListItemModel : ListItemModel, IValuedBorderedListItem<long>, IRestorableListItem
    {
        protected long _value;
        public long Value
        {
            get => IsVisible ? _value : 0;
            set
            {
                // Min is checked first and Max last, so if Min exceeds Max the stored value is
                // Max; for example, with Min 10 and Max 5, setting 7 stores 5.
                if (value < Min)
                {
                    value = Min;
                }

                if (value > Max)
                {
                    value = Max;
                }
                
                SetProperty(ref _value, value);
                RaisePropertyChanged(() => ObservableValue);
                ChangeStateAction?.Invoke();
            }
        }

        public long ObservableValue
        {
            // Ignores IsVisible, so the bound control sees the real value while hidden.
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

                SetProperty(ref _value, value);
                RaisePropertyChanged(() => Value);
                ChangeStateAction?.Invoke();
            }
        }

        /// <summary>
        /// Setting Max or Min leaves any value already stored unchanged.
        /// </summary>
        private long _maxValue;
        public long Max
        {
            get => _maxValue;
            set => SetProperty(ref _maxValue, value);
        }

        private long _minValue;
        public long Min
        {
            get => _minValue;
            set => SetProperty(ref _minValue, value);
        }

        /// <summary>
        /// The number of characters in Max; for example, Max 100 gives 3 and Max -5 gives 2.
        /// </summary>
        public uint MaxLength => (uint)Max.ToString().Length;

        private long _tickFrequency = 1;
        public long TickFrequency
        {
            get => _tickFrequency;
            set => SetProperty(ref _tickFrequency, value);
        }

        private long _smallChange = 1;
        public long SmallChange
        {
            get => _smallChange;
            set => SetProperty(ref _smallChange, value);
        }

        private double _largeChange = 10;
        public double LargeChange
        {
            get => _largeChange;
            set => SetProperty(ref _largeChange, value);
        }

        private string _sufix;
        public string Sufix
        {
            get => _sufix;
            set
            {
                SetProperty(ref _sufix, value);
                RaisePropertyChanged(() => TextAndSufix);
            }
        }

        private string _text;
        /// <summary>
        /// Hides ListItemModel.Text with its own field, so the base Text and this Text can differ.
        /// </summary>
        public new string Text
        {
            get => _text;
            set
            {
                SetProperty(ref _text, value);
                RaisePropertyChanged(() => TextAndSufix);
            }
        }

        /// <summary>
        /// For example, Text "Level" and Sufix "%" give "Level %".
        /// </summary>
        public string TextAndSufix => $"{Text} {Sufix}";

        public Action<bool> ValueRestored { get; set; }

        public SliderListItemModel()
        {
            var messenger = Mvx.IoCProvider.Resolve<IMvxMessenger>();
            // Resolved once, when the model is constructed. A true flag selects the out-of-range
            // text and false selects the wrong-value text.
            ValueRestored += outOfRange =>
            {
                var message = (outOfRange
                    ? Resource.OutOfRangeValueProperSet
                    : Resource.WrongValueProperSet);
                messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(message)));
            };
        }


        public override string ToSearchingString()
        {
            // The base part uses the base Text and Info, then this Text and Value are appended.
            // For example, an empty base Text with this Text "Volume" and Value 5 gives "Volume:
            // 5"; a hidden item shows 0.
            return $"{base.ToSearchingString()}{Text}: {Value}";
        }
    }
}
