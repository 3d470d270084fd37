namespace BrabeTia.MvvmApp.ViewModels
{
    /// <summary>
    /// The connection settings dialog, resolved from the container and shown as a dialog.
    /// </summary>
    public interface IConnectionSettingsViewModel
    {
    }
}
