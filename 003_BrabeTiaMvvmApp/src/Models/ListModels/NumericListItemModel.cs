/*
 * Holds a whole-number list entry bounded by Min and Max, exposed through two clamping setters
 * that share one backing field. Value reads 0 while the item is hidden, whereas ObservableValue
 * always returns the stored number, and each setter raises the other's change notification and
 * then ChangeStateAction. The constructor wires ValueRestored to publish an alert snack bar
 * through the messenger.
 */
using GaltaLio.Resources;
using GaltaLio.Factories;
using BrabeTia.MvvmApp.Messages;
using System;
using MvvmCross;
using MvvmCross.Plugin.Messenger;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class NumericListItemModel : ListItemModel, IHintItem, IValuedBorderedListItem<long>, IValuedListItem<long>, IRestorableListItem
    {
        #region properties

        public long Min { get; set; } = long.MinValue;
        public long Max { get; set; } = long.MaxValue;

        private long _value;
        public long Value
        {
            // A hidden item reports 0 here, so ToSearchingString also shows 0 for it.
            get => IsVisible ? _value : 0;
            set
            {
                // Clamps before storing: with Min 1 and Max 100, setting 250 stores 100 and
                // setting -5 stores 1.
                if (value < Min)
                    value = Min;
                if (value > Max)
                    value = Max;
                SetProperty(ref _value, value);
                RaisePropertyChanged(() => ObservableValue);
                ChangeStateAction?.Invoke();
            }
        }

        public long ObservableValue
        {
            get => _value;
            set
            {
                if (value < Min)
                    value = Min;
                if (value > Max)
                    value = Max;
                SetProperty(ref _value, value);
                RaisePropertyChanged(() => Value);
                ChangeStateAction?.Invoke();
            }
        }

        public int MaxLength
        {
            // Digit count of Max, e.g. 9999 gives 4; with the default long.MaxValue it is 19.
            get => Max.ToString().Length;
        }

        private string _sufix;
        public string Sufix
        {
            get => _sufix;
            set => SetProperty(ref _sufix, value);
        }

        private string _hintObservable = String.Empty;
        public string HintObservable
        {
            get => _hintObservable;
            set => SetProperty(ref _hintObservable, value);
        }

        private string _hint = Resource.Value;
        public string Hint
        {
            get => _hint;
            set { SetProperty(ref _hint, value); HintObservable = _hint; }
        }


        public Action<bool> ValueRestored { get; set; }

        #endregion properties



        public NumericListItemModel()
        {
            // Resolved once from the IoC container, so IMvxMessenger must be registered before any
            // instance is created.
            var messenger = Mvx.IoCProvider.Resolve<IMvxMessenger>();

            ValueRestored += new Action<bool>(delegate (bool outOfRange)
            {
                // The flag picks the text: true for an out-of-range value, false for an otherwise
                // wrong one.
                string message = outOfRange ?
                    Resource.OutOfRangeValueProperSet :
                    Resource.WrongValueProperSet;
                messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(message)));
            });
        }


        public override string ToSearchingString()
        {
            string baseMessage = base.ToSearchingString();
            return $"{baseMessage}: {Value}";
        }
    }
}
