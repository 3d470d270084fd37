using System.Collections.Generic;

namespace BrabeTia.Desktop.Services
{
    /// <summary>
    /// Open and save file dialogs; a returned null means the user cancelled.
    /// </summary>
    public interface IWindowsDialogService
    {
        string GetPathToFileOpen(IEnumerable<string> filters, string defaultExt, string filePath = null);

        string GetPathToFileSave(IEnumerable<string> filters, string defaultExt, string filePath = null);
    }
}
