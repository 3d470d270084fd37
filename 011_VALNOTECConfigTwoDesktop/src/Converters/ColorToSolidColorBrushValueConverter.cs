using System;
using System.Drawing;
using System.Windows.Media;
using Color = System.Drawing.Color;

namespace VALNOTEC.Config.Two.Desktop.Converters
{
    /// <summary>
    /// Turns a System.Drawing colour into a WPF brush, one way only.
    /// </summary>
    public class ColorToSolidColorBrushValueConverter : System.Windows.Data.IValueConverter
    {
        #region Implementation of IValueConverter

        /// <summary>
        /// Converts a value. 
        /// </summary>
        /// <returns>
        /// A converted value. If the method returns null, the valid null value is used.
        /// </returns>
        /// <param name="value">The value to convert, as a Colour</param>
        /// <param name="targetType">The type of the binding target property.</param>
        /// <param name="parameter">The converter parameter to use.</param>
        /// <param name="culture">The culture to use in the converter.</param>
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // A null colour gives a null brush, so the binding uses its null value.
            if (value == null)
                return null;

            switch (value)
            {
                case Color _:
                {
                    var color = (Color)value;

                    // Each ARGB channel is copied as it is, e.g. A=255,R=10,G=20,B=30 gives the
                    // same opaque colour.
                    return new SolidColorBrush(System.Windows.Media.Color.FromArgb(color.A, color.R, color.G, color.B));
                }
                default: 
                    // Any type other than System.Drawing.Color throws and is not converted.
                    throw new InvalidOperationException("Unsupported type [" + value.GetType().Name + "]");
            }
        }

        /// <summary>
        /// Converts a value. 
        /// </summary>
        /// <returns>
        /// A converted value. If the method returns null, the valid null value is used.
        /// </returns>
        /// <param name="value">The value that is produced by the binding target.</param>
        /// <param name="targetType">The type to convert to.</param>
        /// <param name="parameter">The converter parameter to use.</param>
        /// <param name="culture">The culture to use in the converter.</param>
        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // Bindings that write back through this converter throw.
            throw new NotImplementedException();
        }

        #endregion
    }
}
