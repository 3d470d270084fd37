/*
 * Messenger payload naming the view model that hosts a dialog and, through the sender, the
 * dialog's own view model.
 */
using MvvmCross.Plugin.Messenger;
using MvvmCross.ViewModels;

namespace BrabeTia.MvvmApp.Messages
{
    public class CloseDialogMessage : MvxMessage
    {
        #region-- public --

        #region-- public properties --

        public MvxViewModel DialogHost { get; }
        public IMvxViewModel DialogModel { get; }

        #endregion public properties

        #region-- construction --

        public CloseDialogMessage(object sender, MvxViewModel dialogHost) : base(sender)
        {
            DialogHost = dialogHost;
            // Null when the sender is not an IMvxViewModel, since the as cast yields null instead
            // of throwing.
            DialogModel = sender as IMvxViewModel;
        }

        #endregion construction

        #endregion public
    }
}
