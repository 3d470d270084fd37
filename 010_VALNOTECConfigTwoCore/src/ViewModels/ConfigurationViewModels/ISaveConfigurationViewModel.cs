namespace VALNOTEC.Config.Two.Core.ViewModels.ConfigurationViewModels
{
    /// <summary>
    /// The save-configuration dialog; the desktop registers its own class for it.
    /// </summary>
    public interface ISaveConfigurationViewModel
    {
    }
}
