/*
 * Two dialog bases: one plain and one typed by parameter and result. Each adds a StaysOnTop flag
 * and the IDialogWindow interface to the matching view-model base. Both override view destruction
 * so that false always reaches MvvmCross for viewFinishing, whatever the caller passed.
 */
namespace BrabeTia.MvvmApp.ViewModels
{
    using MvvmCross.ViewModels;
    using System.Collections.Generic;
    using System.Threading;
    using MvvmCross.Plugin.Messenger;
    using BrabeTia.MvvmApp.Messages;
    using BrabeTia.MvvmApp.Models.ListModels;
    using BrabeTia.MvvmApp.Utils;
    using GaltaLio.Models;
    using GaltaLio.Domain.Connection;
    using GaltaLio.Resources;
    using GaltaLio.Services;
    using GaltaLio.Utils;

    public abstract class BaseDialogViewModel : BaseViewModel, IDialogWindow
    {
        public bool StaysOnTop { get; set; }

        /// <summary>
        /// Exposes the protected token list, so outside code can add subscriptions that the view
        /// model's Dispose(true) later disposes.
        /// </summary>
        public ICollection<MvxSubscriptionToken> SubscriptionTokens => _subscriptionTokens;

        protected BaseDialogViewModel()
        {
            TokenSource = new CancellationTokenSource();
        }

        public override void ViewDestroy(bool viewFinishing = true)
        {
            // The incoming viewFinishing value is ignored.
            base.ViewDestroy(false);
        }
    }

    public abstract class BaseDialogViewModel<TParameter, TResult> : BaseViewModel<TParameter, TResult>, IDialogWindow
    {
        public bool StaysOnTop { get; set; }

        protected BaseDialogViewModel()
        {
            // The typed base only creates a TokenSource in Initialize, so this gives dialogs one
            // from construction; Initialize later replaces it.
            TokenSource = new CancellationTokenSource();
        }

        public override void ViewDestroy(bool viewFinishing = true)
        {
            base.ViewDestroy(false);
        }
    }
}
