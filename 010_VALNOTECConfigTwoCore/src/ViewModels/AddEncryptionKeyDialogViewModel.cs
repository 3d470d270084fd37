/*
 * Edits an encryption key as either hex text or plain UTF-8 text, and hands back the hex form.
 * IsHexChecked switches mode. It converts the current text with the Converters helpers and sets
 * CurrentMaxSize to the matching limit. The EncryptionKey and CurrentMaxSize setters re-raise
 * Message and IsValid so bound views refresh. The constructor starts in hex mode with an empty key
 * while both limits are still zero. Prepare then writes the limits and the key straight into
 * fields, so no conversion runs.
 */
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Resources;
using GaltaLio.Utils;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class AddEncryptionKeyDialogViewModel : BaseDialogViewModel<AddEncryptionKeyDialogViewModel.AddEncryptionKeyDialogInputModel, string>
    {
        public class AddEncryptionKeyDialogInputModel
        {
            public int HexMaxSize { get; set; }
            public int Utf8MaxSize { get; set; }
            public bool IsHexCheckedVisible { get; set; }
            public string EncryptionKey { get; set; }
        }

        private int _hexMaxSize;
        private int _utf8MaxSize;

        private int _currentMaxSize;
        public int CurrentMaxSize
        {
            get => _currentMaxSize;
            set
            {
                SetProperty(ref _currentMaxSize, value);
                RaisePropertyChanged(() => Message);
                RaisePropertyChanged(() => IsValid);
            }
        }

        private string _encryptionKey;
        public string EncryptionKey
        {
            get => _encryptionKey;
            set
            {
                SetProperty(ref _encryptionKey, value);
                RaisePropertyChanged(() => Message);
                RaisePropertyChanged(() => IsValid);
                RaisePropertyChanged(() => IsCorrectHexString);
            }
        }

        /// <summary>
        /// The value AddCommand returns: in hex mode the text as typed, otherwise the UTF-8 text
        /// converted to hex within the hex limit.
        /// </summary>
        private string HexEncryptionKey => _isHexChecked ? _encryptionKey : Converters.Utf8ToHex(_encryptionKey, _hexMaxSize);

        /// <summary>
        /// True in UTF-8 mode; only text entered in hex mode is checked as hex.
        /// </summary>
        public bool IsCorrectHexString => !IsHexChecked || Converters.IsCorrectHexUtf8String(_encryptionKey, _hexMaxSize);

        private bool _isHexChecked;
        public bool IsHexChecked
        {
            get => _isHexChecked;
            set
            {
                SetProperty(ref _isHexChecked, value);
                // SetProperty has already stored the new mode, but EncryptionKey still holds text
                // in the old form. Turning hex on converts that UTF-8 text to hex; turning it off
                // converts hex back to UTF-8 within the UTF-8 limit.
                _encryptionKey = _isHexChecked ? Converters.Utf8ToHex(EncryptionKey, _hexMaxSize) : Converters.HexToUtf8(EncryptionKey, _utf8MaxSize);
                CurrentMaxSize = _isHexChecked ? _hexMaxSize : _utf8MaxSize;
                // The field was written directly above, so the change has to be raised by hand.
                RaisePropertyChanged(() => EncryptionKey);
            }
        }

        private bool _isHexCheckedVisible;
        public bool IsHexCheckedVisible
        {
            get => _isHexCheckedVisible;
            set => SetProperty(ref _isHexCheckedVisible, value);
        }

        private readonly int MIN_LENGTH = 1;

        public bool IsValid
        {
            get
            {
                if (!_isHexChecked)
                {
                    // UTF-8 mode measures the hex form. For example, with a hex limit of 32, a key
                    // whose hex form has 33 characters is invalid, and so is an empty key.
                    return HexEncryptionKey.Length <= _hexMaxSize && MIN_LENGTH <= HexEncryptionKey.Length;
                }

                // Hidden toggle uses the one-limit overload; a visible toggle uses the overload
                // taking 1 and the hex limit.
                if (!_isHexCheckedVisible)
                {
                    return _encryptionKey.IsValidEncryptionKey(_hexMaxSize);
                }

                return _encryptionKey.IsValidEncryptionKey(1, _hexMaxSize);
            }
        }

        /// <summary>
        /// Shows the current mode's limit and the length of the text as typed, in that mode's
        /// units.
        /// </summary>
        public string Message => string.Format(Resource.SerialNumberLengthTemplate, _currentMaxSize, "", _encryptionKey.Length);

        public AddEncryptionKeyDialogViewModel()
        {
            EncryptionKey = string.Empty;
            // Runs while both limits are zero, so this first conversion works on an empty string.
            IsHexChecked = true;
        }

        public override void Prepare(AddEncryptionKeyDialogInputModel parameter)
        {
            _hexMaxSize = parameter.HexMaxSize;
            _utf8MaxSize = parameter.Utf8MaxSize;
            // Stored without conversion, so the key is read in the current mode, hex unless the
            // mode was changed before Prepare.
            _encryptionKey = parameter.EncryptionKey;
            IsHexCheckedVisible = parameter.IsHexCheckedVisible;
            // Also raises Message and IsValid for the freshly loaded key and limits.
            CurrentMaxSize = _isHexChecked ? _hexMaxSize : _utf8MaxSize;
        }

        public async void AddCommand()
        {
            await CloseCommand(HexEncryptionKey);
        }
    }
}
