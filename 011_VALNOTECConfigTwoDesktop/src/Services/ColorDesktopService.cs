/*
 * Finds the theme resource dictionary once and converts its WPF brush colors to System.Drawing
 * colors. All other IColorService members are not supported on desktop and throw.
 */
using System.Drawing;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Media;
using BrabeTia.MvvmApp.Services;
using Color = System.Drawing.Color;

namespace VALNOTEC.Config.Two.Desktop.Services
{
    public class ColorDesktopService : IColorService
    {
        private readonly ResourceDictionary themes;

        public ColorDesktopService()
        {
            // Picks the one merged dictionary whose source points to the theme in the
            // BrabeTia.Desktop assembly.
            string pattern = @"(\/BrabeTia.Desktop;component\/Themes\/)((Theme))";
            // Only dictionaries with a Source are checked; SingleOrDefault leaves themes null when
            // no source matches the pattern and throws if more than one does.
            themes = Application.Current.Resources.MergedDictionaries
                .Where(rd => rd.Source != null).Where(rd => Regex.Match(rd.Source.OriginalString, pattern).Success).SingleOrDefault();
        }

        public Color GetColor(string resourceName)
        {
            // A missing key, or a resource that is not a SolidColorBrush, yields Color.Empty
            // instead of an exception.
            if (!(themes[resourceName] is SolidColorBrush brush)) return Color.Empty;
            var mediaColor = brush.Color;
            // Channels copy one to one, so a brush of #80FF0000 gives alpha 128, red 255, green 0
            // and blue 0.
            return Color.FromArgb(mediaColor.A, mediaColor.R, mediaColor.G, mediaColor.B);
        }

        public int GetColorId(int attributeId)
        {
            throw new System.NotSupportedException();
        }

        public int GetColorId(string colorName)
        {
            throw new System.NotSupportedException();
        }

        public string GetColorString(string resourceName)
        {
            throw new System.NotSupportedException();
        }

        public string GetColorString(int attributeId)
        {
            throw new System.NotSupportedException();
        }
    }
}
