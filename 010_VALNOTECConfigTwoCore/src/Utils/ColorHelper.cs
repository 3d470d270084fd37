/*
 * Converts a System.Drawing color to an OxyPlot color through its packed ARGB value.
 */
using OxyPlot;

namespace VALNOTEC.Config.Two.Core.Utils
{
    public static class ColorHelper
    {
        public static OxyColor ToOxyColor(this System.Drawing.Color color)
        {
            return OxyColor.FromUInt32((uint)color.ToArgb());
        }
    }
}
