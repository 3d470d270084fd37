/*
 * Hosts the firmware update view model in a window that the main window owns only until it has
 * loaded. When the view model raises Closing, the window closes, and a Retry brings the window to
 * the foreground. After closing, the view model's close command is awaited,
 * WindowHelper.FirmwareUpdating is cleared and a CloseWindowMessage is published. A dropped
 * firmware file only fills in the file path box.
 */
using System;
using System.Windows;
using VALNOTEC.Config.Two.Core.Utils;
using VALNOTEC.Config.Two.Desktop.Utils;
using VALNOTEC.Config.Two.Desktop.ViewModels;
using VALNOTEC.Config.Two.Desktop.Messages;
using VALNOTEC.Config.Two.Desktop.Models;
using BrabeTia.MvvmApp.ViewModels;
using MaterialDesignThemes.Wpf;
using MvvmCross.Views;
using MvvmCross.WeakSubscription;

namespace VALNOTEC.Config.Two.Desktop.Views
{
    public partial class FirmwareUpdateDesktopView
    {
        private FirmwareUpdateDesktopViewModel _firmwareUpdateDesktopViewModel;

        public FirmwareUpdateDesktopView()
        {
            InitializeComponent(); 
            DialogHost = RootDialog;

            // The main window owns this one while it opens. Loaded clears Owner, and after that
            // minimizing or closing the main window no longer carries this one along.
            Owner = Application.Current.MainWindow;

            Closed   += FirmwareUpdateView_Closed;
            Loaded   += FirmwareUpdateView_Loaded;
        }

        private void FirmwareUpdateView_Loaded(object sender, RoutedEventArgs e)
        {
            _firmwareUpdateDesktopViewModel = DataContext as FirmwareUpdateDesktopViewModel;
            _firmwareUpdateDesktopViewModel.Closing += () => Close();
            _firmwareUpdateDesktopViewModel.Retry += () =>
                    MainWindowHelper.SetForegroundWindow(this);

            Owner = null;
        }


        private async void FirmwareUpdateView_Closed(object sender, EventArgs e)
        {
            await _firmwareUpdateDesktopViewModel.CloseCommand();

            WindowHelper.FirmwareUpdating = false;

            _messenger.Publish(new CloseWindowMessage(this, this));
        }

        #region DragAndDrop
        private void MvxWindowHost_DragOver(object sender, DragEventArgs e)
        {
            // Copy is offered only for data the helper accepts for a firmware window; drags it
            // rejects get no effect and are marked handled.
            var check = MainWindowHelper.CheckDragDropData(e, WindowType.Firmware, out var filePath, out _);

            e.Effects = DragDropEffects.None;

            if (check)
            {
                e.Effects = DragDropEffects.Copy;
            }

            e.Handled = !check;
        }

        public void MvxWindowHost_Drop(object sender, DragEventArgs e)
        {
            var windowType = WindowType.Firmware;
            var check = MainWindowHelper.CheckDragDropData(e, WindowType.Firmware, out var filePath, out windowType);

            e.Effects = DragDropEffects.None;

            if (check)
            {
                e.Effects = DragDropEffects.Copy;
            }

            e.Handled = !check;

            // The path is written only when the helper reports a firmware file; nothing else is
            // started here.
            if (!string.IsNullOrEmpty(filePath) && windowType == WindowType.Firmware)
            {
                FirmwareFilePath.Text = filePath;
            }
        }
        #endregion
    }
}
