namespace VALNOTEC.Config.Two.Core.Models
{
    /// <summary>
    /// Colour theme of the application; its name is the name of the theme's resources.
    /// </summary>
    public enum ThemeColor
    {
        Dark,
        Light
    }
}
