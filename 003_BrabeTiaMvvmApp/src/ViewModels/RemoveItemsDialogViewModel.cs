using GaltaLio.Resources;
using MvvmCross.Commands;

namespace BrabeTia.MvvmApp.ViewModels
{
   /// <summary>
   /// Takes the number of selected items and closes with true when removal is confirmed.
   /// </summary>
   public class RemoveItemsDialogViewModel : BaseDialogViewModel<int, bool>
    {
        #region Properties

        private string _confirmationMessage;
        public string ConfirmationMessage
        {
            get => _confirmationMessage;
            set => SetProperty(ref _confirmationMessage, value);
        }

        #endregion

        #region Public methods

        public override void Prepare(int parameter)
        {
            // -1 leaves Title and the message untouched so the dialog can open before the count is
            // known.
            if (parameter == -1)
            {
                // parameter == -1 means it's not ready to be displayed so we leave seemingly empty tile for 1-2 frames
                // because we don't know yet how many items have been selected.
                return;
            }

            if (parameter == 1)
            {
                Title = Resource.RemovalConfirmationSingle;
                // The message is set through the property, so a change notification is raised for
                // the message.
                ConfirmationMessage = null;
            }
            else
            {
                Title = Resource.RemovalConfirmation;
                // A count of 3 turns the "{0}" placeholder into "3"; zero and negatives other than
                // -1 take this branch as well.
                ConfirmationMessage = Resource.RemoveElementsConfirmation.Replace("{0}", string.Format("{0}", parameter));
            }
        }

        public async void OpenCommand()
        {
            await CloseCommand(true);
        }
        #endregion
    }
}
