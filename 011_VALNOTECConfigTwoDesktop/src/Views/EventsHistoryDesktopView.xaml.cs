/*
 * Shows the filtered history of log events as a list and an OxyPlot chart, restoring and saving
 * the window's bounds through the shared desktop configuration. On load it routes the view model's
 * Closing, CollectionChanged and ChartVisibilityChanged events to the window, attaches scroll and
 * key handlers to the list, and builds the chart model. Unloading unloads the plot. Closing saves
 * the bounds, awaits the view model's close command, clears WindowHelper.EventsHistoryOpened and
 * publishes a CloseWindowMessage. Dropped history files are imported through the view model.
 * Snackbar messages aimed at an events-history view model are shown, with an immediate repeat of
 * the same text skipped.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using BrabeTia.Desktop.Controls;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.ViewModels;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Utils;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Desktop.Messages;
using VALNOTEC.Config.Two.Desktop.Models;
using VALNOTEC.Config.Two.Desktop.Utils;
using VALNOTEC.Config.Two.Desktop.ViewModels.CommunicationViewModels.EventsHistoryViewModels;
using MaterialDesignThemes.Wpf;
using MvvmCross;
using MvvmCross.Plugin.Messenger;
using MvvmCross.Views;
using MvvmCross.WeakSubscription;
using OxyPlot;
using OxyPlot.Wpf;
using GaltaLio.Services;
using GaltaLio.Utils;
using GaltaLio.Domain.Monitor;

namespace VALNOTEC.Config.Two.Desktop.Views
{
    public partial class EventsHistoryDesktopView
    {
        private EventsHistoryViewModelBase                     eventsHistoryViewModel;
        private readonly IAppConfigurationService              _appConfigurationService;
        private EventsHistoryChartViewModel                    eventsHistoryChartViewModel;
        /// <summary>
        /// Serves both as the snackbar display time and as the delay before an entry leaves
        /// _messages, so the two stay in step.
        /// </summary>
        private readonly TimeSpan                              _messageTime;
        /// <summary>
        /// Holds recently shown snackbar items. The top entry is compared with each new message to
        /// skip identical text shown back to back, and every push is matched by one pop after
        /// _messageTime.
        /// </summary>
        private readonly Stack<TextWithIcon>                   _messages;

        public EventsHistoryDesktopView()
        {
            InitializeComponent();

            DialogHost = RootDialog;

            _appConfigurationService = Mvx.IoCProvider.GetSingleton<IAppConfigurationService>();

            Closed     += EventsHistoryDesktopView_Closed;
            Loaded     += EventsHistoryView_Loaded;
            Unloaded   += EventsHistoryDesktopView_Unloaded;
            
            HistoryLogList.KeyDown += (s, e) =>
            {
                // Only plain Ctrl+C copies; with Shift or Alt also held, the Modifiers comparison
                // fails.
                if (e.Key == Key.C && e.KeyboardDevice.Modifiers == ModifierKeys.Control)
                {
                    // Selected items that are not LogEvent are dropped. The rest are put in Id
                    // order, whatever the selection order, before ConcatWith joins them with a
                    // CRLF separator.
                    var selected = HistoryLogList.SelectedItems
                        .OfType<LogEvent>()
                        .OrderBy(ev => ev.Id)
                        .ToArray()
                        .ConcatWith("\r\n");

                    System.Windows.Clipboard.SetText(selected);
                }

            };

            _messages = new Stack<TextWithIcon>();


            _messageTime = TimeSpan.FromSeconds(4);
            SnackbarTree.MessageQueue = new SnackbarMessageQueue(_messageTime);
            _messenger.SubscribeOnMainThread<SnackBarMessage>(AddMessege, MvxReference.Strong);

        }

        #region EventHadlers

        private async void EventsHistoryDesktopView_Closed(object sender, EventArgs e)
        {
            SaveConfig(_appConfigurationService.GetConfiguration() as AppConfigurationDesktop);

            await eventsHistoryViewModel.CloseCommand();

            WindowHelper.EventsHistoryOpened = false;

            _messenger.Publish(new CloseWindowMessage(this, this));
        }

        private void SearchFieldButtonClear_Click(object sender, RoutedEventArgs e)
        {
            SearchField.Clear();

            // After clearing, a synthetic Escape key-up is raised on the search field, so handlers
            // listening for Escape there react as if the user had pressed it. Focus then returns
            // to the field.
            var keyEventArgs = new KeyEventArgs(Keyboard.PrimaryDevice, Keyboard.PrimaryDevice.ActiveSource, 0, Key.Escape) { RoutedEvent = KeyUpEvent, Source = e.Source };
            SearchField.RaiseEvent(keyEventArgs);

            SearchField.Focus();
        }

        private void EventsHistoryView_Loaded(object sender, RoutedEventArgs e)
        {
            LoadConfig();

            eventsHistoryViewModel = (DataContext as EventsHistoryViewModelBase);

            eventsHistoryViewModel.Closing += () => Close();

            eventsHistoryChartViewModel = eventsHistoryViewModel.ChartViewModel as EventsHistoryChartViewModel;
            // Both a view model collection change and a binding source update scroll the selected
            // event into view; the view model event passes null routed arguments, which the
            // handler never reads.
            eventsHistoryViewModel.CollectionChanged += () => HistoryLogList_CollectionChanged(this, null);

            HistoryLogList.SourceUpdated += HistoryLogList_CollectionChanged;
            // The scroll and key handlers are attached to the list's ScrollViewer in the list's
            // own Loaded event, not here.
            HistoryLogList.Loaded += (ss,ee) =>
            {
                HistoryLogList.ScrollViewer.ScrollChanged     += HistoryLogListScrollViewer_ScrollChanged;
                HistoryLogList.ScrollViewer.PreviewKeyDown    += ScrollViewer_PreviewKeyDown;
            };

            WindowHelper.EventsHistoryOpened = true;

            // A hidden chart lets the log grid span two rows and take over the chart's row; a
            // visible one limits it to one. The same rule is applied again at the end of this
            // method for the initial state.
            eventsHistoryChartViewModel.EventsHistoryViewModel.ChartVisibilityChanged += () => Grid.SetRowSpan(LogGrid, eventsHistoryChartViewModel.IsChartVisible ? 1 : 2);
            // The plot is loaded and filled with the currently filtered events, and only then is
            // it assigned to the DataPlot control.
            eventsHistoryChartViewModel.LoadDataPlot();
            eventsHistoryChartViewModel.UpdateDataPlot(eventsHistoryViewModel.FilteredLogEvents, true);
            DataPlot.Model = eventsHistoryChartViewModel.DataPlotModel;
            Grid.SetRowSpan(LogGrid, eventsHistoryChartViewModel.IsChartVisible ? 1 : 2);
        }

        private void EventsHistoryDesktopView_Unloaded(object sender, RoutedEventArgs e)
        {
            eventsHistoryChartViewModel.UnloadDataPlot();
        }

        private void ScrollViewer_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // Prior and Next are Page Up and Page Down; marking them handled in the preview phase
            // keeps the ScrollViewer from paging.
            if (e.Key == Key.Prior || e.Key == Key.Next)
                e.Handled = true;
        }

        private void HistoryLogListScrollViewer_ScrollChanged(object sender, ScrollChangedEventArgs e)
        {
            // When the content height changes, the offset moves by the same amount, so the
            // distance to the end of the list stays the same. Example: at offset 400, 60 px of new
            // content gives a scroll to 460. A change of 0, as in a plain user scroll, is left
            // alone.
            if (e.ExtentHeightChange != 0.0)
            {
                HistoryLogList.ScrollViewer.ScrollToVerticalOffset(e.VerticalOffset + e.ExtentHeightChange);
                e.Handled = true;
            }
        }

        private void HistoryLogList_CollectionChanged(object sender, RoutedEventArgs e)
        {
            HistoryLogList.ScrollIntoView(HistoryLogList.SelectedItem);
        }

        #endregion

        #region DragAndDrop

        private void MvxWindowHost_DragOver(object sender, DragEventArgs e)
        {
            // Copy is offered only for data that CheckDragDropData accepts for a history window;
            // drags it rejects get no effect and are marked handled.
            var check = MainWindowHelper.CheckDragDropData(e, WindowType.History, out var filePath, out _);

            e.Effects = DragDropEffects.None;

            if (check)
            {
                e.Effects = DragDropEffects.Copy;
            }

            e.Handled = !check;
        }


        public async void MvxWindowHost_Drop(object sender, DragEventArgs e)
        {
            var windowType = WindowType.History;
            var check = MainWindowHelper.CheckDragDropData(e, WindowType.History, out var filePath, out windowType);

            e.Effects = DragDropEffects.None;

            if (check)
            {
                e.Effects = DragDropEffects.Copy;
            }

            e.Handled = !check;

            // The drop is checked again. A file is imported only when a path was found and the
            // helper reports it as a history file; other window types are ignored here.
            if (!string.IsNullOrEmpty(filePath) && windowType == WindowType.History)
            {
                var vm = this.DataContext as EventsHistoryDesktopViewModel;
                var ext = Path.GetExtension(filePath).ToLower();
                await vm.ImportFromFile(filePath);
            }
        }

        #endregion

        #region Internal methods

        private void LoadConfig()
        {
            var configurationDesktop = _appConfigurationService.GetConfiguration() as AppConfigurationDesktop;
            if (configurationDesktop == null) return;

            var inRange = false;
            var screens = System.Windows.Forms.Screen.AllScreens;
            foreach (var screen in screens)
            {
                // The saved bounds are applied only when the saved top-left point, truncated to
                // int, lies on a connected screen; otherwise the window keeps its default
                // placement.
                if (screen.Bounds.Contains((int)configurationDesktop.HistoryWindowLeft, (int)configurationDesktop.HistoryWindowTop))
                {
                    inRange = true;
                    break;
                }
            }

            if (inRange)
            {
                Left = configurationDesktop.HistoryWindowLeft;
                Top = configurationDesktop.HistoryWindowTop;
                Width = configurationDesktop.HistoryWindowWidth;
                Height = configurationDesktop.HistoryWindowHeight;
                WindowState = configurationDesktop.HistoryWindowMaximized ? WindowState.Maximized : WindowState.Normal;
            }
        }

        private void SaveConfig(AppConfigurationDesktop configurationDesktop)
        {
            configurationDesktop.HistoryWindowLeft      = Left;
            configurationDesktop.HistoryWindowTop       = Top;
            configurationDesktop.HistoryWindowWidth     = Width;
            configurationDesktop.HistoryWindowHeight    = Height;
            configurationDesktop.HistoryWindowMaximized = WindowState == WindowState.Maximized;
        }

        private void AddMessege(SnackBarMessage message)
        {
            // Messages whose target is not an events-history view model are ignored.
            if (!(message.SpecificViewModel is EventsHistoryViewModelBase))
                return;

            System.Windows.Media.Brush brush = null;
            // The icon colour arrives as a string and BrushConverter turns it into a brush;
            // without a colour, the brush stays null.
            if(message.SnackBarMessageModel.IconForeground != null)
            {
                var bc = new System.Windows.Media.BrushConverter();
                brush = (System.Windows.Media.Brush)bc.ConvertFromString(message.SnackBarMessageModel.IconForeground);
            }
            

            Application.Current.Dispatcher.Invoke(() =>
            {
                var textWithIcon = new TextWithIcon()
                {
                    Text = message.SnackBarMessageModel.Message,
                    IconName = message.SnackBarMessageModel.IconName,
                    IconForeground = brush
                };

                try
                {
                    // A message whose text equals the item on top of the stack, which is still
                    // within its display time, is dropped.
                    if (_messages.Count > 0 && _messages.Peek().Text == textWithIcon.Text)
                        return;
                }
                catch { }

                _messages.Push(textWithIcon);
                SnackbarTree.MessageQueue.Enqueue(
                    _messages.Peek(), false);
                // After _messageTime a background task pops one entry, so the same text can be
                // shown again once that time has passed.
                Task.Run(() =>
                {
                    Thread.Sleep(_messageTime);
                    _messages.Pop();
                });
            });
        }
        #endregion internal methods
    }
}
