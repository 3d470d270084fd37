namespace VALNOTEC.Config.Two.Core.Models
{
    /// <summary>
    /// Colours of the texts on the control panel page; the colour service finds each as the
    /// "MonitorTextColor" resource with this name appended.
    /// </summary>
    public enum MonitorTextColor
    {
        Black,
        Green,
        Orange,
        Red
    }
}
