namespace BrabeTia.Desktop.Models
{
    /// <summary>
    /// One brush of a theme file: its name and its colour as text (e.g. "#FF2196F3").
    /// </summary>
    public class ThemeBrushSerializable
    {
        public string Name { get; set; }

        public string Color { get; set; }
    }
}
