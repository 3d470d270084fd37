/*
 * Confirmation dialog for restoring defaults; it closes with true when the user confirms.
 */
using BrabeTia.MvvmApp.ViewModels;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class RestoreDefaultsDialogViewModel : BaseDialogViewModel<bool, bool>
    {
        /// <summary>
        /// Confirmation message
        /// </summary>
        private string _confirmationMessage;
        public string ConfirmationMessage
        {
            get => _confirmationMessage;
            set => SetProperty(ref _confirmationMessage, value);
        }

        public override void Prepare(bool param = false)
        {
        }

        /// <summary>
        /// Closes the dialog with true; Prepare ignores its parameter.
        /// </summary>
        public async void RestoreCommand()
        {
            await CloseCommand(true);
        }
    }
}
