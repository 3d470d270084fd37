/*
 * Hosts the main shell and reacts to messenger messages: it shows and closes modal dialogs in the
 * single RootDialog host, tracks open tool windows, queues snackbar notifications, clears the
 * search field and loads a configuration given as startup arguments. Dialogs are kept in
 * _dialogsOpened in opening order, and the last one is the one displayed. Closing a dialog starts
 * a background polling task that waits until that dialog is on top, removes it, then shows the
 * previous one again. _context and AsyncDispatcher are set only when the view is loaded, and
 * Dispose releases the messenger subscriptions.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Threading;
using BrabeTia.Desktop.Controls;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Factories;
using GaltaLio.Resources;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Models;
using VALNOTEC.Config.Two.Core.Services.ConfigurationService;
using VALNOTEC.Config.Two.Core.Utils;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Core.ViewModels.ConfigurationViewModels;
using VALNOTEC.Config.Two.Desktop.Messages;
using VALNOTEC.Config.Two.Desktop.Utils;
using VALNOTEC.Config.Two.Desktop.ViewModels;
using MahApps.Metro.Controls;
using MaterialDesignThemes.Wpf;
using MvvmCross;
using MvvmCross.Base;
using MvvmCross.Platforms.Wpf.Views;
using MvvmCross.Plugin.Messenger;
using MvvmCross.Presenters;
using MvvmCross.Views;
using NLog;

namespace VALNOTEC.Config.Two.Desktop.Views
{
    public partial class MainView : MvxWpfView
    {
        /// <summary>
        /// Dialogs shown in the root host, in opening order; the last entry is the one being
        /// displayed.
        /// </summary>
        private readonly List<IMvxView> _dialogsOpened;
        /// <summary>
        /// Dialogs asked to close that are still waiting for CloseDialogWhenOnTop to reach them.
        /// </summary>
        private readonly List<IMvxView> _dialogsClosed;

        /// <summary>
        /// Tool windows opened by ShowWindow, used to keep one window per window type.
        /// </summary>
        private readonly List<FrameworkElement> _windows;

        /// <summary>
        /// Recent snackbar messages; the top entry is compared to drop a repeat of the same text,
        /// and an entry is popped after _messageTime.
        /// </summary>
        private readonly Stack<TextWithIcon> _messages;

        private readonly TimeSpan _messageTime;

        private readonly ICollection<MvxSubscriptionToken> _subscriptionTokens;
        
        private MainViewModel _context;

        private readonly Logger _logger;

        private IMvxMainThreadAsyncDispatcher AsyncDispatcher;

        public MainView()
        {
            InitializeComponent();
            _windows = new List<FrameworkElement>();
            _dialogsOpened = new List<IMvxView>();
            _dialogsClosed = new List<IMvxView>();
            _messages = new Stack<TextWithIcon>();
            _messageTime = TimeSpan.FromSeconds(4);

            _logger = LogManager.GetCurrentClassLogger();

            SnackbarThree.MessageQueue = new SnackbarMessageQueue(_messageTime);
            var messenger = Mvx.IoCProvider.Resolve<IMvxMessenger>();
            // Handlers that touch controls directly are subscribed on the main thread;
            // UpdateApplication, DoEvents and UpdateLeftMenu go through the Dispatcher themselves.
            // NewConfigurationMessage is held weakly; the rest are strong and stay until Dispose.
            _subscriptionTokens = new List<MvxSubscriptionToken>
            {
                messenger.SubscribeOnMainThread<SnackBarMessage>(AddMessege, MvxReference.Strong),
                messenger.SubscribeOnMainThread<CloseDialogMessage>(CloseDialog, MvxReference.Strong),
                messenger.SubscribeOnMainThread<CloseAllDialogsMessage>(CloseAllDialogs, MvxReference.Strong),
                messenger.SubscribeOnMainThread<ShowDialogMessage>(ShowDialog, MvxReference.Strong),
                messenger.SubscribeOnMainThread<ShowWindowMessage>(ShowWindow, MvxReference.Strong),
                messenger.SubscribeOnMainThread<CloseWindowMessage>(CloseWindow, MvxReference.Strong),
                messenger.SubscribeOnMainThread<ClearSearchResultsMessage>(ClearSearchResults, MvxReference.Strong),
                messenger.Subscribe<UpdateApplicationMessage>(UpdateApplication, MvxReference.Strong),
                messenger.Subscribe<LoadConfigFromArgsMessage>(LoadArgsConfig, MvxReference.Strong),
                messenger.Subscribe<NewConfigurationMessage>(UpdateLeftMenu, MvxReference.Weak),
                messenger.Subscribe<DoEventsMessage>(DoEvents, MvxReference.Strong)
            };

            LeftMenuListView.SelectionChanged += (s, e) =>
            {
            };
            
            // CloseDialogWhenOnTop and LeftMenuGrid_UpdateMargin depend on these two fields, so
            // they need the view to be loaded first.
            Loaded += (s, e) =>
            {
                _context = DataContext as MainViewModel;
                AsyncDispatcher = Mvx.IoCProvider.Resolve<IMvxMainThreadAsyncDispatcher>();
            };
        }

        private void DoEvents(DoEventsMessage obj)
        {
            // Invoking an empty delegate at Background priority blocks until the dispatcher has
            // processed pending higher-priority work such as layout and rendering.
            Dispatcher.Invoke(DispatcherPriority.Background, new Action(delegate { }));
        }

        private async void LoadArgsConfig(LoadConfigFromArgsMessage message)
        {
            var fileService = Mvx.IoCProvider.Resolve<IFileService>();
            var serializeService = Mvx.IoCProvider.Resolve<ISerializeService>();
            var messenger = Mvx.IoCProvider.Resolve<IMvxMessenger>();
            var logger = LogManager.GetCurrentClassLogger();

            var args = message.StartupArgs;
            
            // The first argument is the file path; a second argument, if present, is passed on,
            // and the last flag is true only when there is none. Example: args {"a.cfg"} loads
            // a.cfg with null and true.
            if (args.Length != 0)
            {
                logger.Info("Loading configuration file");
                var openConfigurationViewModel = ((OpenConfigurationDesktopViewModel) Mvx.IoCProvider.Resolve<IOpenConfigurationViewModel>());
                string pathToFile = args[0];

                try
                {
                    // A temp file holds JSON wrapping a serialized file; its SerializedEmiFile
                    // content is loaded, then InitializeTempFileMessage hands the wrapper on.
                    if (message.FileExtension == GaltaLio.Models.FileExtension.Tmp)
                    {
                        var json = fileService.LoadTextFile(pathToFile);

                        var file = serializeService.Deserialize<TempFileModel>(json);
                        await openConfigurationViewModel.LoadEmiConfiguration(file.SerializedEmiFile,
                            pathToFile,
                            args.Length > 1 ? args[1] : null,
                            args.Length <= 1);
                        messenger.Publish(new InitializeTempFileMessage(this, file));
                    }
                    else
                        await openConfigurationViewModel.LoadConfiguration(pathToFile,
                            args.Length > 1 ? args[1] : null,
                            args.Length <= 1);
                }
                catch
                {
                    logger.Error("Cannot load configuration file " + pathToFile);
                    messenger.Publish(new SnackBarMessage(this,
                        SnackBarMessageFactory.AlertMessage(Resource.CanNotLoadFile))
                    );
                }
            }
        }

        private void UpdateLeftMenu(NewConfigurationMessage message)
        {
            // Raising LoadedEvent again makes the list's Loaded handlers rerun for the new
            // configuration before layout is refreshed.
            LeftMenuListView.Dispatcher.Invoke(() =>
            {
                LeftMenuListView
                    .RaiseEvent(new RoutedEventArgs(LoadedEvent));
                LeftMenuListView.UpdateLayout();
            });
        }

        /// <summary>
        /// Releases every messenger subscription before the base disposal; because it hides the
        /// base method, it runs only when called through a MainView reference.
        /// </summary>
        public new void Dispose()
        {
            foreach (var subscriptionToken in _subscriptionTokens)
            {
                subscriptionToken.Dispose();
            }

            Dispose(true);
        }

        private void UpdateApplication(UpdateApplicationMessage message)
        {
            // Shutdown is requested on the UI thread first, then a process is started for
            // message.FileName.
            Dispatcher.Invoke(() => { Application.Current.Shutdown(); });
            Process.Start(message.FileName ?? "");
        }

        private void CloseAllDialogs(CloseAllDialogsMessage obj)
        {
            // Emptying both lists makes any pending CloseDialogWhenOnTop loop exit at its next
            // check without touching the host again.
            _dialogsOpened.Clear();
            _dialogsClosed.Clear();
            ModalWindowHelper.OpenedDialogs.Clear();
            CloseHost();
        }

        private void CloseDialog(CloseDialogMessage message)
        {
            // Messages naming a specific dialog host belong to that host; only the root host is
            // handled here.
            if (message.DialogHost != null)
                return;

            // Every open view whose view model matches is queued; the close runs on a background
            // task so a dialog that is not on top waits its turn.
            var views = _dialogsOpened.Where(dialog => message.DialogModel == dialog.ViewModel).ToArray();

            foreach (var dialog in views)
            {
                _dialogsClosed.Add(dialog);
                _logger.Info($"Dialog {dialog} queued to close");
                new Task(async () => { await CloseDialogWhenOnTop(dialog); }).Start();
            }
        }


        /// <summary>
        /// Polls every 50 ms until the dialog is both last in _dialogsOpened and the content of
        /// RootDialog, then removes it from both lists and from ModalWindowHelper.OpenedDialogs,
        /// closes the host and shows the new last dialog. It stops without closing as soon as the
        /// dialog is missing from either list, for example after CloseAllDialogs.
        /// </summary>
        private async Task CloseDialogWhenOnTop(IMvxView awaitedDialogView)
        {
            CancellationTokenSource closingDialogToken = new CancellationTokenSource();

            IMvxView currentHostDialog = null;
            
            while (!closingDialogToken.IsCancellationRequested)
            {
                if (!_dialogsOpened.Contains(awaitedDialogView) || !_dialogsClosed.Contains(awaitedDialogView))
                {
                    _dialogsClosed.Remove(awaitedDialogView);
                    break;
                }

                await AsyncDispatcher.ExecuteOnMainThreadAsync(() =>
                {
                    // The host's content is read on the main thread because it belongs to a UI
                    // control.
                    currentHostDialog = RootDialog.DialogContent as IMvxView;
                }, true);
                if (_dialogsClosed.Count > 0 && _dialogsOpened.Count > 0 && currentHostDialog != null &&
                    _dialogsOpened.Last() == awaitedDialogView && currentHostDialog == awaitedDialogView)
                {
                    _logger.Info($"Closing dialog {currentHostDialog}");

                    _dialogsOpened.Remove(awaitedDialogView);
                    _dialogsClosed.Remove(awaitedDialogView);

                    await AsyncDispatcher.ExecuteOnMainThreadAsync(() =>
                    {
                        if (awaitedDialogView is FrameworkElement element)
                        {
                            ModalWindowHelper.OpenedDialogs = new Stack<IDialogWindow>(ModalWindowHelper.OpenedDialogs
                                .Except(new[] {element.DataContext as IDialogWindow}));
                        }

                        CloseHost();

                        if (_dialogsOpened.Count > 0)
                        {
                            // With the closed dialog removed, the previous dialog is put back into
                            // the single host.
                            DialogHostEx.ShowDialog(RootDialog, _dialogsOpened.Last());
                        }
                    }, true);
                    closingDialogToken?.Cancel();
                }

                await Task.Delay(TimeSpan.FromMilliseconds(50));
            }
        }

        /// <summary>
        /// Messages aimed at a specific view model are ignored here. The icon colour string goes
        /// through BrushConverter, so "Red" or "#FF0000" becomes a brush.
        /// </summary>
        private void AddMessege(SnackBarMessage message)
        {
            if (message.SpecificViewModel != null)
                return;

            var c = new BrushConverter();
            Brush brush = null;
            if (message.SnackBarMessageModel.IconForeground != null)
                brush = (Brush) c.ConvertFromString(message.SnackBarMessageModel.IconForeground);

            Application.Current.Dispatcher.Invoke(() =>
            {
                var messageTextWithIcon = new TextWithIcon
                {
                    Text = message.SnackBarMessageModel.Message,
                    IconName = message.SnackBarMessageModel.IconName,
                    IconForeground = brush
                };
                // Prevents double messages as this are not recognizable in Snackbar
                try
                {
                    if (_messages.Count > 0 && _messages.Peek().Text == messageTextWithIcon.Text)
                    {
                        return;
                    }
                }
                catch
                {
                }

                // The entry is popped again after _messageTime (4 seconds), so a repeated text is
                // dropped only while a matching entry is still on top.
                _messages.Push(messageTextWithIcon);


                SnackbarThree.MessageQueue.Enqueue(_messages.Peek());
                Task.Run(() =>
                {
                    Thread.Sleep(_messageTime);
                    _messages.Pop();
                });
            });
        }

        private void ShowDialog(ShowDialogMessage message)
        {
            if (message.DialogHost != null)
                return;

            // Nothing opens over a dialog flagged StaysOnTop, and a dialog of the same type as the
            // one on top is not stacked again unless its context is an InfoDialogViewModel.
            if (ModalWindowHelper.OpenedDialogs.Any(d => d.StaysOnTop))
                return;
            if (_dialogsOpened.Any())
            {
                Type lastDialog = _dialogsOpened.Last().GetType();
                Type spawnRequester = message.DialogModel.GetType();
                
                if (lastDialog == spawnRequester && message.DialogContext.GetType() != typeof(InfoDialogViewModel))
                    return;
            }

            SnackbarThree.MessageQueue = new SnackbarMessageQueue(_messageTime);
            _dialogsOpened.Add(message.DialogModel);

            // Only FrameworkElement dialogs push their context here, which matches the removal in
            // CloseDialogWhenOnTop, since that also requires a FrameworkElement.
            if (message.DialogModel is FrameworkElement)
                ModalWindowHelper.OpenedDialogs.Push(message.DialogContext);


            // The host shows one dialog at a time. Closing it lets the new dialog replace the
            // current one, which stays in _dialogsOpened to be shown again later.
            CloseHost();
            _logger.Info($"Opening dialog {message.DialogModel}");
            DialogHostEx.ShowDialog(RootDialog, message.DialogModel);
        }

        private void CloseHost()
        {
            if (RootDialog.IsOpen)
            {
                RootDialog.IsOpen = false;
                ClearRightMenuFocus();
            }
        }


        private void ShowWindow(ShowWindowMessage message)
        {
            var newWindow = message.FrameworkElement;
            if (!(newWindow is MvxWindow window))
                return;

            // Only one window per type: an existing window is restored from minimized and
            // activated instead of a second one being opened.
            var fe = _windows.FirstOrDefault(w => w.GetType() == window.GetType());

            if (fe is MvxWindow win)
            {
                if (win.WindowState == WindowState.Minimized)
                    win.WindowState = WindowState.Normal;
                win.Activate();
            }
            else
            {
                _windows.Add(window);
                window.ShowActivated = true;
                window.Show();
            }
        }

        private void CloseWindow(CloseWindowMessage message)
        {
            if (!(message.FrameworkElement is MvxWindow))
                return;

            // Removing the closed window lets the next ShowWindow of that type open a new one.
            _windows.Remove(message.FrameworkElement);
        }

        private void LeftMenuGrid_UpdateMargin(object sender, RoutedEventArgs e)
        {
            // The margin is zero only when tabs are hidden and the menu is not force-hidden;
            // otherwise it is Constants.LeftMenuHiddenWidth. The menu's shown state is recorded
            // only outside force-hide, so force-hiding does not overwrite it.
            MainElements.Margin = new Thickness(
                _context.TabsHidden && !_context.ForceLeftMenuHidden ? 0 : Constants.LeftMenuHiddenWidth, 0, 0, 0);

            if (!_context.ForceLeftMenuHidden)
            {
                _context.WasMenuShownOnForceHide = !_context.TabsHidden;
            }
        }

        private void ClearRightMenuFocus()
        {
        }

        private void ClearSearchResults(ClearSearchResultsMessage message)
        {
            // Reuses the clear button handler, with the message sender as the event source.
            SearchFieldButtonClear_Click(
                message.Sender, new RoutedEventArgs(KeyUpEvent, message.Sender));
        }

        private void SearchFieldButtonClear_Click(object sender, RoutedEventArgs e)
        {
            SearchField.Clear();

            // A synthetic Escape key-up is raised on the search field so its key handlers react as
            // if Escape had been released.
            var fakeEvent = new KeyEventArgs(
                Keyboard.PrimaryDevice, Keyboard.PrimaryDevice.ActiveSource, 0, Key.Escape)
            {
                RoutedEvent = KeyUpEvent, Source = e.Source
            };
            SearchField.RaiseEvent(fakeEvent); // So ClearSearch button could close Snackbar
            SearchField.Focus();
        }
    }
}
