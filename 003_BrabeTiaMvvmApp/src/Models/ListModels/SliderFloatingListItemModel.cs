/*
 * A slider item holding a double. Value and ObservableValue share one field clamped to the range
 * from Min to Max. Value reads 0 while hidden, and each setter notifies its twin and fires
 * ChangeStateAction. The item also holds display settings (tick, decimals, step sizes, a suffix
 * joined to its own Text) and a ValueRestored callback that publishes a snackbar alert through the
 * MvvmCross messenger.
 */
using System;
using BrabeTia.MvvmApp.Messages;
using GaltaLio.Factories;
using GaltaLio.Resources;
using MvvmCross;
using MvvmCross.Plugin.Messenger;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class SliderFloatingListItemModel : ListItemModel, IValuedBorderedListItem<double>, IRestorableListItem
    {
        protected double _value;
        public double Value
        {
            get => IsVisible ? _value : 0;
            set
            {
                // Min is checked before Max, so when Min exceeds Max the stored value ends up at
                // Max; for example, with Min 10 and Max 5, setting 7 becomes 10 and then 5.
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

        public double ObservableValue
        {
            // Returns the stored field even while hidden, so the bound control keeps its position.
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

        private double _maxValue;
        /// <summary>
        /// Changing Max or Min does not re-clamp a value already stored.
        /// </summary>
        public double Max
        {
            get => _maxValue;
            set => SetProperty(ref _maxValue, value);
        }

        private double _minValue;
        public double Min
        {
            get => _minValue;
            set => SetProperty(ref _minValue, value);
        }

        /// <summary>
        /// The length of Max as a string, plus one, plus Decimals; for example, Max 100 and
        /// Decimals 1 give 3 + 1 + 1 = 5.
        /// </summary>
        public uint MaxLength => (uint)(Max.ToString().Length + 1 + Decimals);

        private double _tickFrequency = 0.1;
        public double TickFrequency
        {
            get => _tickFrequency;
            set => SetProperty(ref _tickFrequency, value);
        }

        private long _decimals = 1;
        public long Decimals
        {
            get => _decimals;
            set => SetProperty(ref _decimals, value);
        }

        private double _smallChange = 1;
        public double SmallChange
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
        /// Hides ListItemModel.Text with a separate field, so base members such as
        /// ToSearchingString read the base Text, not this one.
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
        /// For example, Text "Gain" and Sufix "dB" give "Gain dB"; a null Sufix leaves a trailing
        /// space.
        /// </summary>
        public string TextAndSufix => $"{Text} {Sufix}";

        public Action<bool> ValueRestored { get; set; }

        public SliderFloatingListItemModel()
        {
            var messenger = Mvx.IoCProvider.Resolve<IMvxMessenger>();
            // The messenger is resolved once, at construction. The flag picks the
            // OutOfRangeValueProperSet text when true and WrongValueProperSet otherwise. Assigning
            // ValueRestored instead of adding to it drops this handler.
            ValueRestored += outOfRange =>
            {
                var message = (outOfRange
                    ? Resource.OutOfRangeValueProperSet
                    : Resource.WrongValueProperSet);
                messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(message)));
            };
        }
    }
}
