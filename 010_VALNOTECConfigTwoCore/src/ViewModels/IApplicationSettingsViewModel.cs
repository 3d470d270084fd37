namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// The application settings dialog (language, theme); the desktop registers its own class for it.
    /// </summary>
    public interface IApplicationSettingsViewModel
    {
    }
}
