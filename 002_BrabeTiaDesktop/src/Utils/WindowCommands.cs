/*
 * Shared commands for custom window chrome buttons. Each expects its command parameter to be the
 * Window to close, maximize, minimize or restore.
 */
using System.Windows;
using System.Windows.Input;

namespace BrabeTia.Desktop.Utils
{
    public static class WindowCommands
    {
        /// <summary>
        /// A parameter that is not a Window makes the cast throw when the command executes.
        /// </summary>
        public static readonly ICommand CloseCommand = new RelayCommand(o => SystemCommands.CloseWindow((Window)o));
        public static readonly ICommand MaximizeCommand = new RelayCommand(o => SystemCommands.MaximizeWindow((Window)o));
        public static readonly ICommand MinimizeCommand = new RelayCommand(o => SystemCommands.MinimizeWindow((Window)o));
        public static readonly ICommand RestoreCommand = new RelayCommand(o => SystemCommands.RestoreWindow((Window)o));
    }
}
