/*
 * Messenger payload for opening a dialog, bundling the dialog's view, its hosting view model and
 * an IDialogWindow context, all fixed at construction.
 */
using BrabeTia.MvvmApp.ViewModels;
using MvvmCross.Plugin.Messenger;
using MvvmCross.ViewModels;
using MvvmCross.Views;

namespace BrabeTia.MvvmApp.Messages
{
    public class ShowDialogMessage : MvxMessage
    {
        #region-- public --

        #region-- public properties --

        public MvxViewModel DialogHost { get; }
        /// <summary>
        /// Despite the name, this holds an IMvxView, not a view model.
        /// </summary>
        public IMvxView DialogModel { get; }
        public IDialogWindow DialogContext { get; }

        #endregion public properties

        #region-- construction --

        public ShowDialogMessage(object sender, IMvxView dialogModel,
            MvxViewModel dialogHost, IDialogWindow dialogContext) :
            base(sender)
        {
            DialogModel = dialogModel;
            DialogHost = dialogHost;
            DialogContext = dialogContext;
        }

        #endregion construction

        #endregion public
    }
}
