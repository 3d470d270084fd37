/*
 * Holds a code entry whose Value setter stores only text that ValueRegexAction approves, ignoring
 * rejected text and recording each accepted value as LastProperValue. SetAnyValue bypasses the
 * check and leaves LastProperValue alone. HintObservable is kept in step by hand, showing Hint
 * while the value is empty. With a messenger, ValueRestored publishes an alert snack bar and
 * refreshes the bound value and hint; without one, ValueRestored stays null.
 */
using BrabeTia.MvvmApp.Messages;
using GaltaLio.Factories;
using GaltaLio.Utils;
using GaltaLio.Resources;
using System;
using System.ComponentModel;
using MvvmCross.Plugin.Messenger;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class PasswordTextListItemModel : ListItemModel, IDataErrorInfo, IHintItem
    {
        #region private

        #region private properties
        private string _value = String.Empty;

        private bool _displayValue;
        private bool _canPeek;

        public string Value
        {
            get => _value;
            set
            {
                // A rejected value changes nothing and raises no notification; the default
                // validator accepts every string, null included.
                if (ValueRegexAction.Invoke(value))
                {
                    SetProperty(ref _value, value);
                    LastProperValue = _value;
                    HintObservable = string.IsNullOrEmpty(value) ? Hint : String.Empty;
                    ChangeStateAction?.Invoke();
                }
            }
        }

        public void SetAnyValue(string value)
        {
            // SetProperty takes its notification name from the calling member, here SetAnyValue,
            // so the explicit Value notification below is what tells bindings the value changed.
            SetProperty(ref _value, value);
            HintObservable = string.IsNullOrEmpty(value) ? Hint : String.Empty;
            RaisePropertyChanged(() => Value);
            RaisePropertyChanged(() => HintObservable);
            ChangeStateAction?.Invoke();
        }

        private string _hintObservable = Resource.TextHint;
        public string HintObservable
        {
            get => _hintObservable;
            set => SetProperty(ref _hintObservable, value);
        }

        private string _hint = Resource.TextHint;
        public string Hint
        {
            get => _hint;
            // Setting Hint copies it into HintObservable regardless of the current value; the next
            // accepted Value or SetAnyValue recomputes it.
            set { SetProperty(ref _hint, value); HintObservable = _hint; }
        }

        public bool DisplayValue
        {
            get => _displayValue;
            set => SetProperty(ref _displayValue, value);
        }

        public bool CanPeek
        {
            get => _canPeek;
            set => SetProperty(ref _canPeek, value);
        }

        private bool _isNumericOnly = true;
        public bool IsNumericOnly
        {
            get => _isNumericOnly;
            set => SetProperty(ref _isNumericOnly, value);
        }

        private string _errorMessage = Resource.TextBoxValidationError;
        public string ErrorMessage
        {
            get => _errorMessage;
            set => SetProperty(ref _errorMessage, value);
        }

        #region IDataError implementation

        /// <summary>
        /// Checks the raw stored text, ignoring visibility, against the current validator, so text
        /// stored by SetAnyValue can fail here even though it was stored.
        /// </summary>
        public override bool Validates => _valueRegexAction.Invoke(_value);

        #endregion IDataError implementation

        #endregion private properties

        #endregion private

        #region-- public --

        #region public properties

        public string RestoreValueMessage { get; set; } = Resource.WrongCodePreviousRestored;
        public string WrongCodeInfo { get; set; } = Resource.WrongCodeInfo;
        /// <summary>
        /// Empty until the Value setter accepts a value; SetAnyValue never updates it.
        /// </summary>
        public string LastProperValue { get; protected set; } = String.Empty;

        public Action ValueRestored { get; set; }

        private Func<string, bool> _valueRegexAction = v => true;
        public Func<string, bool> ValueRegexAction
        {
            get => _valueRegexAction;
            set => SetProperty(ref _valueRegexAction, value);
        }

        public string VisibleValue => IsVisible ? _value : string.Empty;

        public const int ValueMaxLength_7 = 7;
        public const int ValueMaxLength_15 = 15;
        public const int ValueMaxLength_31 = 31;

        private int _maxLength = int.MaxValue;
        public int MaxLength
        {
            get => _maxLength;
            set => SetProperty(ref _maxLength, value);
        }

        #region IDataError implementation

        /// <summary>
        /// The object-level error is always the WrongCodeInfo text, while the indexer reports no
        /// error for any column, so per-field error display stays empty.
        /// </summary>
        public string Error => WrongCodeInfo;

        public string this[string columnName]
        {
            get
            {
                return string.Empty;
            }
        }

        #endregion IDataError implementation

        #endregion public properties

        #region-- construction --

        #region public

        public PasswordTextListItemModel(int maxLength)
        {
            MaxLength = maxLength;
            Hint = Resource.EnterCode;
        }
        public PasswordTextListItemModel(int maxLength, IMvxMessenger messenger) : this(maxLength)
        {
            // The handler changes no value itself; it announces the restore and re-raises Value
            // and HintObservable so bindings reread whatever the caller left in place.
            ValueRestored += new Action(delegate ()
            {
                messenger.Publish(new SnackBarMessage(this,
                    SnackBarMessageFactory.AlertMessage(Functions.FormatTemplateWith(RestoreValueMessage, WrongCodeInfo))));

                RaisePropertyChanged(() => Value);
                RaisePropertyChanged(() => HintObservable);
            });
        }

        #endregion public

        #endregion construction

        #endregion public
    }
}
