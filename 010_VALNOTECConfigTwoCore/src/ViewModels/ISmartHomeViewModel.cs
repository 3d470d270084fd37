namespace VALNOTEC.Config.Two.Core.ViewModels.LeftMenuViewModels.CpxViewModels.HardwareViewModels.SmartHomeViewModels
{
    /// <summary>
    /// The smart home page of the left menu; the desktop registers its own class for it.
    /// </summary>
    public interface ISmartHomeViewModel
    {
    }
}
