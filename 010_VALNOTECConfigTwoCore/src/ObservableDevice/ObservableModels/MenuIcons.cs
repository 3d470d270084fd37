namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
    /// <summary>
    /// Names of the icons the observable models show for themselves (read with nameof).
    /// </summary>
    public enum MenuIcons
    {
        NoneIcon,
        In,
        Out,
        KP,
        KP32,
        KPNew
    }
}
