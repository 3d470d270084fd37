namespace VALNOTEC.Config.Two.Core.ViewModels.ConfigurationViewModels
{
    /// <summary>
    /// The open-configuration page; the desktop registers its own class for it.
    /// </summary>
    public interface IOpenConfigurationViewModel
    {
    }
}
