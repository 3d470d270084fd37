/*
 * Messenger payload carrying a snack bar model; SpecificViewModel is not set by the constructor,
 * so it stays null unless assigned afterwards.
 */
using MvvmCross.Plugin.Messenger;
using GaltaLio.Models;
using BrabeTia.MvvmApp.ViewModels;

namespace BrabeTia.MvvmApp.Messages
{
    public class SnackBarMessage : MvxMessage
    {
        public BaseViewModel SpecificViewModel { get; set; }

        public SnackBarMessageModel SnackBarMessageModel { get; }

        public SnackBarMessage(object sender, SnackBarMessageModel snackBarMessageModel) : base(sender)
        {
            SnackBarMessageModel = snackBarMessageModel;
        }
    }
}
