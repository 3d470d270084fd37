/*
 * Dialog view model whose ShowAsInfo flag is true whenever Prepare receives any non-null
 * parameter. Its continue action closes the dialog with DialogResult.Save.
 */
using BrabeTia.MvvmApp.Utils;
using MvvmCross.Commands;

namespace BrabeTia.MvvmApp.ViewModels
{
   public class SavingWirelessSettingsDialogViewModel : BaseDialogViewModel<object, DialogResult>
    {
        #region Properties

        private bool _showAsInfo;
        public bool ShowAsInfo
        {
            get => _showAsInfo;
            set => SetProperty(ref _showAsInfo, value);
        }

        #endregion

        #region Public methods

        public override void Prepare(object parameter)
        {
            ShowAsInfo = parameter != null;
        }

        public async void ContinueCommand()
        {
            await CloseCommand(DialogResult.Save);
        }
        #endregion
    }
}
