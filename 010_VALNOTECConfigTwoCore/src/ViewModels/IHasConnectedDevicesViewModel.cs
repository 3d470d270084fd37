namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// A page listing connected devices; the edit button of a row opens that device's page.
    /// </summary>
    public interface IHasConnectedDevicesViewModel
    {
        void NavigateConnectedDeviceCommand(object element);
    }
}
