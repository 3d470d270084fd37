/*
 * Base text entry for list rows: it stores text without checking it and leaves validation to
 * Validates and the IDataErrorInfo indexer, both driven by ValueRegexAction. Value reads empty
 * while the item is hidden, whereas ObservableValue always gives the stored text, and each write
 * re-raises the hint and ObservableValue. HintObservable is computed on every read, so the hint
 * appears whenever the visible value is empty.
 */
using GaltaLio.Resources;
using GaltaLio.Factories;
using BrabeTia.MvvmApp.Messages;
using System;
using System.ComponentModel;
using MvvmCross.Plugin.Messenger;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class TextListItemModel : ListItemModel, IDataErrorInfo, IHintItem
    {
        #region properties

        protected string _value = String.Empty;
        public string Value
        {
            get => IsVisible ? _value : String.Empty;
            set
            {
                // Any string is stored, including one the validator rejects; MaxLength is not
                // compared here either.
                SetProperty(ref _value, value);
                RaisePropertyChanged(() => HintObservable);
                RaisePropertyChanged(() => ObservableValue);
                ChangeStateAction?.Invoke();
            }
        }

        public string ObservableValue { get => _value; }

        private string _hintObservable = Resource.TextHint;
        public string HintObservable
        {
            // Gives Hint when Value is empty or the item is hidden, else empty; the stored
            // _hintObservable plays no part in the result.
            get => string.IsNullOrEmpty(Value) ? Hint : String.Empty;
            set => SetProperty(ref _hintObservable, value);
        }

        private string _hint = Resource.TextHint;
        public string Hint
        {
            get => _hint;
            set { SetProperty(ref _hint, value); HintObservable = _hint; }
        }

        /// <summary>
        /// Uses the raw stored text, so a hidden item is judged on its real content, while the
        /// indexer judges the visible Value.
        /// </summary>
        public override bool Validates => _valueRegexAction.Invoke(_value);

        private Func<string, bool> _nullableValueRegexAction;
        public Func<string, bool> NullableValueRegexAction => _nullableValueRegexAction;

        private Func<string, bool> _valueRegexAction = v => true;
        public Func<string, bool> ValueRegexAction
        {
            get => _valueRegexAction;
            set
            {
                SetProperty(ref _valueRegexAction, value);
                // NullableValueRegexAction stays null until this setter runs at least once; the
                // default accept-all lambda is never copied into it.
                _nullableValueRegexAction = value;
            }
        }

        private string _errorMessage = String.Empty;
        public string ErrorMessage
        {
            get => _errorMessage;
            set => SetProperty(ref _errorMessage, value);
        }

        public const int ValueMaxLength_5 = 5;
        public const int ValueMaxLength_15 = 15;
        public const int ValueMaxLength_31 = 31;

        private int _maxLength;
        public int MaxLength
        {
            get => _maxLength;
            protected set => SetProperty(ref _maxLength, value);
        }

        #region IDataError implementation

        public string Error => null;

        public string this[string columnName]
        {
            get
            {
                // Only the "Value" column is checked; a failure returns ErrorMessage, which is
                // empty by default, so an error can show as blank text.
                if (columnName == "Value" && !ValueRegexAction.Invoke(Value))
                {
                    return ErrorMessage;
                }
                return string.Empty;
            }
        }

        #endregion IDataError implementation

        #endregion properties

        #region-- public --

        #region-- construction --

        public TextListItemModel(int maxLength)
        {
            MaxLength = maxLength;
        }
        public TextListItemModel(int maxLength, IMvxMessenger messenger) : this(maxLength) { }

        #endregion construction

        #region-- public methods --

        public override string ToSearchingString()
        {
            string baseMessage = base.ToSearchingString();
            // A hidden or empty entry contributes its hint after the ": " instead of a value.
            string thisValueOrHint = string.IsNullOrEmpty(Value) ? Hint : Value;
            return $"{baseMessage}: {thisValueOrHint}";
        }

        #endregion public methods

        #endregion public
    }
}
