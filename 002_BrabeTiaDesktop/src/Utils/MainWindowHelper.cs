using System;
using System.Diagnostics;
using System.Runtime.InteropServices;

namespace BrabeTia.Desktop.Utils
{
    public static class MainWindowHelper
    {
        [DllImport("user32.dll")]
        private static extern IntPtr GetForegroundWindow();
        [DllImport("user32.dll")]
        private static extern int GetWindowThreadProcessId(IntPtr handle, out int processId);

        /// <summary>
        /// True when the foreground window belongs to this process; safe to read off the UI thread.
        /// </summary>
        public static bool IsApplicationActive
        {
            get
            {
                var hWnd = GetForegroundWindow();
                if (hWnd == IntPtr.Zero)
                    return false;

                GetWindowThreadProcessId(hWnd, out var activePid);
                return activePid == Process.GetCurrentProcess().Id;
            }
        }
    }
}
