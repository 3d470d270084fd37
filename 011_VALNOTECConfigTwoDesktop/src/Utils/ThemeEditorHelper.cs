/*
 * Converts a WPF color to bytes in A, R, G, B order and keeps the theme editor's scroll position.
 */
using System.Windows.Media;

namespace VALNOTEC.Config.Two.Desktop.Utils
{
    public static class ThemeEditorHelper
    {
        public static double ThemeEditorScrollPos;

        public static byte[] ToArgb(this Color color)
        {
            return new[] { color.A, color.R, color.G, color.B };
        }
    }
}
