namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// The firmware update dialog; the desktop registers its own class for it.
    /// </summary>
    public interface IFirmwareUpdateViewModel
    {
    }
}
