namespace BrabeTia.Desktop.Services.ThemeService
{
    public interface IThemeService
    {
        /// <summary>
        /// Name of the theme loaded last.
        /// </summary>
        string LastUsedTheme { get; }

        bool LoadThemeResources(string themeName);
    }
}
