/*
 * Three-button confirmation dialog. The buttons map to slots 0, 1 and 2 of an action array, and
 * each slot holds the DialogResult the dialog closes with when that button is pressed. A slot set
 * to None hides its button and turns its command into a no-op. One button can be marked default
 * through three mutually exclusive boolean properties backed by a single index.
 */
namespace BrabeTia.MvvmApp.ViewModels
{
    using System;
    using BrabeTia.MvvmApp.Utils;

    public class ConfirmationDialogViewModel : BaseDialogViewModel<object, DialogResult>
    {
        /// <summary>
        /// Write-only: a null array, or one not exactly three long, is ignored and the previous
        /// actions stay.
        /// </summary>
        public DialogResult[] Actions
        {
            set
            {
                if (value != null && value.Length == 3)
                    SetProperty(ref _actions, value);
            }
        }

        /// <summary>
        /// Default layout of Ok, None and Cancel shows Action1 and Cancel and hides Action2.
        /// </summary>
        DialogResult[] _actions = new DialogResult[] { DialogResult.Ok, DialogResult.None, DialogResult.Cancel };
        /// <summary>
        /// Setting false does nothing; setting DefaultAction2 true stores 1, so DefaultAction1 and
        /// DefaultCancel then read false.
        /// </summary>
        public bool DefaultAction1
        {
            get { return _defaultButton == 0; }
            set { if (value) SetProperty(ref _defaultButton, 0); }
        }
        public bool DefaultAction2
        {
            get { return _defaultButton == 1; }
            set { if (value) SetProperty(ref _defaultButton, 1); }
        }
        public bool DefaultCancel
        {
            get { return _defaultButton == 2; }
            set { if (value) SetProperty(ref _defaultButton, 2); }
        }
        public bool VisibleAction1
        {
            get { return _actions[0] != DialogResult.None; }
        }
        public bool VisibleAction2
        {
            get { return _actions[1] != DialogResult.None; }
        }
        public bool VisibleCancel
        {
            get { return _actions[2] != DialogResult.None; }
        }

        private string _confirmationMessage;

        public string ConfirmationMessage
        {
            get { return _confirmationMessage; }
            set { SetProperty(ref _confirmationMessage, value); }
        }

        /// <summary>
        /// Computed from the field: null or "" gives false.
        /// </summary>
        public bool ConfirmationMessageNotEmpty
        {
            get
            {
                return !String.IsNullOrEmpty(_confirmationMessage);
            }
        }

        private string _errorMessage;

        public string ErrorMessage
        {
            get { return _errorMessage; }
            set { SetProperty(ref _errorMessage, value); }
        }

        public bool ErrorMessageNotEmpty
        {
            get
            {
                return !String.IsNullOrEmpty(_errorMessage);
            }
        }

        string _labelAction1;
        public string LabelAction1
        {
            get { return _labelAction1; }
            set { SetProperty(ref _labelAction1, value); }
        }

        string _labelAction2;
        public string LabelAction2
        {
            get { return _labelAction2; }
            set { SetProperty(ref _labelAction2, value); }
        }

        string _labelCancel;
        public string LabelCancel
        {
            get { return _labelCancel; }
            set { SetProperty(ref _labelCancel, value); }
        }

        /// <summary>
        /// -1 marks no default button, so all three Default properties read false.
        /// </summary>
        int _defaultButton = -1;

        public ConfirmationDialogViewModel()
        {
        }

        /// <summary>
        /// The parameter is ignored; the dialog is configured through its properties.
        /// </summary>
        public override void Prepare(object parameter)
        {
        }

        /// <summary>
        /// With the default array this closes with Ok, while Action2Command returns without closing
        /// because slot 1 is None.
        /// </summary>
        public async void Action1Command()
        {
            if (_actions[0] != DialogResult.None)
                await CloseCommand(_actions[0]);
        }

        public async void Action2Command()
        {
            if (_actions[1] != DialogResult.None)
                await CloseCommand(_actions[1]);
        }

        public async void CancelCommand()
        {
            if (_actions[2] != DialogResult.None)
                await CloseCommand(_actions[2]);
        }
    }
}
