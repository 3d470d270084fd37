/*
 * Shows Win32 open and save file dialogs and returns the chosen path, or null when the user
 * cancels.
 */
using Microsoft.Win32;
using GaltaLio.Utils;
using System.Collections.Generic;
using System.IO;

namespace BrabeTia.Desktop.Services
{
    /// <summary>
    /// Dialog window service for windows platform
    /// </summary>
    public class WindowsDialogService
        : IWindowsDialogService
    {
        public string GetPathToFileOpen(IEnumerable<string> filters, string defaultExt, string filePath)
        {
            // FileName preselects the given path. The filter string is built from the filter list
            // by a shared helper.
            var dlg = new OpenFileDialog
            {
                DefaultExt = defaultExt,
                Filter = Functions.CreateDialogFilter(filters),
                FileName = filePath,
                ValidateNames = true
            };

            return dlg.ShowDialog() == true ? dlg.FileName : null;
        }

        public string GetPathToFileSave(IEnumerable<string> filters, string defaultExt, string filePath)
        {
            var dlg = new SaveFileDialog
            {
                DefaultExt = defaultExt,
                Filter = Functions.CreateDialogFilter(filters),
                FileName = filePath,
                ValidateNames = true
            };

            // FilterIndex is 1-based, hence the minus one. The chosen file's extension is replaced
            // with the one Functions.GetExtensionFromFilters returns for that zero-based index.
            return dlg.ShowDialog() == true
                ? Path.ChangeExtension(dlg.FileName, Functions.GetExtensionFromFilters(filters, dlg.FilterIndex - 1))
                : null;
        }
    }
}
