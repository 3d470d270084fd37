/*
 * Static helpers shared by the desktop windows: checking whether this process owns the foreground
 * window, bringing a window to the front, relaying move and resize events, filtering dropped files
 * by window, and restarting the application. Restart writes the current configuration to a
 * temporary file, starts a new instance with that path and the device's service code as arguments,
 * then shuts this instance down. The static events, StartupArgs and OpenWindows hold state shared
 * across the whole application.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Interop;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Models;
using VALNOTEC.Config.Two.Core.Services.ConfigurationService;
using VALNOTEC.Config.Two.Core.Utils;
using VALNOTEC.Config.Two.Desktop.Models;
using MvvmCross;
using MvvmCross.Platforms.Wpf.Views;
using MvvmCross.Plugin.Messenger;
using GaltaLio.DataContext;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Services;
using GaltaLio.Utils;

namespace VALNOTEC.Config.Two.Desktop.Utils
{
    public static class MainWindowHelper
    {
        [DllImport("user32.dll")]
        private static extern IntPtr GetForegroundWindow();
        [DllImport("user32.dll", SetLastError = true)]
        private static extern int GetWindowThreadProcessId(IntPtr handle, out int processId);
        [DllImport("user32.dll")]
        private static extern bool SetForegroundWindow(IntPtr hWnd);
        public static event Action<Window> WindowMoved;
        public static event Action<Window> WindowResized;
        public static string[] StartupArgs { get; set; }

        public static bool IsApplicationActive
        {
            get
            {
                // Having no foreground window, for instance while activation is switching, counts
                // as inactive.
                IntPtr hWnd = GetForegroundWindow();
                if (hWnd == IntPtr.Zero)
                {
                    return false;
                }

                var pid = Process.GetCurrentProcess().Id;
                // The foreground window's owning process ID is compared with this process's ID, so
                // a window of any other program gives false.
                GetWindowThreadProcessId(hWnd, out var activePid);
                return activePid == pid;
            }
        }

        private static IntPtr GetWindowHandle(Window window)
        {
            WindowInteropHelper wndHelper = new WindowInteropHelper(window);
            // Handle stays zero until the window's native window exists, so a call before that
            // cannot bring the window to the front.
            return wndHelper.Handle;
        }

        public static void SetForegroundWindow(Window window)
        {
            var handle = GetWindowHandle(window);
            // The Win32 call raises the window at the OS level, and Activate then activates it in
            // WPF.
            SetForegroundWindow(handle);
            window.Activate();
        }

        /// <summary>
        /// Windows call these to notify subscribers; with no subscriber nothing happens.
        /// </summary>
        public static void RaiseOnWindowMoved(Window caller)
        {
            WindowMoved?.Invoke(caller);
        }

        public static void RaiseOnWindowResized(Window caller)
        {
            WindowResized?.Invoke(caller);
        }

        public static string ApplicationDataPath => Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Assembly.GetEntryAssembly().GetName().Name);

        public static void Restart(object sender)
        {
            var fileService = Mvx.IoCProvider.Resolve<IFileService>();
            var emiService = Mvx.IoCProvider.Resolve<IConfigurationService>();
            var deviceService = Mvx.IoCProvider.Resolve<IDeviceService>();
            var memoryMapService = Mvx.IoCProvider.Resolve<IMemoryMapService>();
            var serializeService = Mvx.IoCProvider.Resolve<ISerializeService>();
            var messenger = Mvx.IoCProvider.Resolve<IMvxMessenger>();
            var dataContext = Mvx.IoCProvider.Resolve<IDataContext>();

            string[] args = Array.Empty<string>();

            // In the start view there is no open configuration, so the new instance receives no
            // arguments.
            if (!WindowHelper.InStartView)
            {
                // Published before cloning so subscribers can push pending state into the current
                // context; the clone then becomes FileContext.
                messenger.Publish(new UpdateCurrenctContextMessage(sender));
                var contextDevice = deviceService.GetDeviceClone(dataContext.CurrentContext);
                dataContext.FileContext = contextDevice;
                // GetTempFileName creates an empty temp file and returns its path. Appending the
                // config name and ".tmp" names a different file: ...\tmpAB12.tmp with config Demo
                // becomes ...\tmpAB12.tmp.Demo.tmp.
                string emiPath = Path.GetTempFileName() + "." + WindowHelper.CurrentConfigName + ".tmp";
                var serializedEmi = emiService.GetFileContent(true);
                var model = new TempFileModel { SerializedEmiFile = serializedEmi };
                // Subscribers can add their own state to the model before it is serialized and
                // written.
                messenger.Publish(new PrepareTempFileMessage(sender, model));
                var jsonData = (string)serializeService.Serialize(model);

                fileService.SaveTextFile(emiPath, jsonData);
                // The service code is read as a string parameter from the current context's
                // configuration.
                string serviceCode = ((StrParamBase)memoryMapService.GetParam<CpxServiceCode>(dataContext.CurrentContext.Config)).Value;

                // Each argument is quoted so a path containing spaces stays a single argument; the
                // new instance receives the temp file path first and the service code second.
                args = new[] {emiPath, serviceCode}
                    .Select(Functions.EncloseInQuotations).ToArray();
            }

            // ResourceAssembly.Location is this application's assembly file; the new process
            // starts before this one shuts down.
            Process.Start(Application.ResourceAssembly.Location, string.Join(" ", args));
            Application.Current.Shutdown();
        }

        public static bool IsProperDropFile(string filePath, WindowType window, out WindowType windowToUse)
        {
            windowToUse = window;
            // Lowercased so ".EFI" and ".efi" match alike.
            string extension = Path.GetExtension(filePath).ToLower();
            string[] filterExtensions = { ".emi", ".cmi", ".efi", ".efi2", ".csv", ".elg" };
            string[] histroryExtensions = { ".csv", ".elg" };
            string[] firmwareExtensions = { ".efi", ".efi2" };
            switch (window)
            {
                // The main window accepts all six extensions and redirects history and firmware
                // files. For example, "run.ELG" returns true with windowToUse set to History,
                // while ".emi" and ".cmi" stay on Main.
                case WindowType.Main:
                    {
                        if (histroryExtensions.Contains(extension))
                        {
                            windowToUse = WindowType.History;
                        }


                        if (firmwareExtensions.Contains(extension))
                        {
                            windowToUse = WindowType.Firmware;
                        }

                        return filterExtensions.Contains(extension);
                    }
                // The other windows accept only their own extensions and never redirect.
                case WindowType.History:
                {
                    return histroryExtensions.Contains(extension);
                }
                case WindowType.Firmware:
                {
                    return firmwareExtensions.Contains(extension);
                }
                // Unknown window types reject every file.
                default:
                    return false;
            }
        }

        public static bool CheckDragDropData(DragEventArgs e, WindowType windowSender, out string file, out WindowType windowToUse)
        {
            windowToUse = windowSender;
            file = string.Empty;
            if (e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                string[] files = (string[])e.Data.GetData(DataFormats.FileDrop);
                // Only a single dropped file is accepted. Several files, or data that is not a
                // file drop, return false with file empty and windowToUse equal to the sender.
                if (files.Length == 1)
                {
                    bool isProper = IsProperDropFile(files[0], windowSender, out windowToUse);
                    if (isProper)
                    {
                        file = files[0];
                    }

                    return isProper;
                }
            }

            return false;
        }

        /// <summary>
        /// Shared list of open windows; nothing in this class adds or removes entries.
        /// </summary>
        public static List<MvxWindow> OpenWindows { get; set; } = new List<MvxWindow>();
    }
}
