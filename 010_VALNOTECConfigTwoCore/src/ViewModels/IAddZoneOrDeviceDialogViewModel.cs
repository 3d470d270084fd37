namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// The add zone or device dialog; the desktop registers its own class for it.
    /// </summary>
    public interface IAddZoneOrDeviceDialogViewModel
    {
    }
}
