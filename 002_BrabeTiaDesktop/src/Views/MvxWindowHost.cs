using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Messages;
using MaterialDesignThemes.Wpf;
using MvvmCross;
using MvvmCross.Platforms.Wpf.Views;
using MvvmCross.Plugin.Messenger;
using MvvmCross.ViewModels;
using MvvmCross.Views;
using VALNOTEC.Config.Two.Core.Attributes;

namespace BrabeTia.Desktop.Views
{
    /// <summary>
    /// Window of a view model of type T. Dialogs whose hosting model is this window's view model
    /// are shown in its DialogHost, one at a time: the newest on top, the one below comes back when
    /// it closes. The main view leaves those dialogs to the window. The presenter shows it as a
    /// window of its own.
    /// </summary>
    [Window]
    public class MvxWindowHost<T> : MvxWindow where T : MvxViewModel
    {
        protected readonly IMvxMessenger _messenger;
        private readonly List<MvxSubscriptionToken> _subscriptionTokens;
        private readonly List<IMvxView> _dialogs = new List<IMvxView>();

        public DialogHost DialogHost { get; set; }

        public new T ViewModel
        {
            get => base.ViewModel as T;
            set => base.ViewModel = value;
        }

        public MvxWindowHost()
        {
            _messenger = Mvx.IoCProvider.Resolve<IMvxMessenger>();
            _subscriptionTokens = new List<MvxSubscriptionToken>
            {
                _messenger.SubscribeOnMainThread<ShowDialogMessage>(ShowDialog, MvxReference.Strong),
                _messenger.SubscribeOnMainThread<CloseDialogMessage>(CloseDialog, MvxReference.Strong)
            };
            Closed += (s, e) => _subscriptionTokens.ForEach(token => token.Dispose());
        }

        private bool IsHostedHere(MvxViewModel dialogHost) =>
            dialogHost != null && dialogHost == ViewModel && DialogHost != null;

        private void ShowDialog(ShowDialogMessage message)
        {
            if (!IsHostedHere(message.DialogHost))
                return;

            _dialogs.Add(message.DialogModel);
            DialogHost.IsOpen = false;
            DialogHost.ShowDialog(message.DialogModel);
        }

        private void CloseDialog(CloseDialogMessage message)
        {
            if (!IsHostedHere(message.DialogHost) || _dialogs.RemoveAll(d => d.ViewModel == message.DialogModel) == 0)
                return;

            DialogHost.IsOpen = false;
            if (_dialogs.Count > 0)
                DialogHost.ShowDialog(_dialogs.Last());
        }
    }
}
