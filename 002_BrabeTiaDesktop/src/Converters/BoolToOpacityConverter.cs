/*
 * Multi-binding converter that dims an element. values[0] is the flag and values[1] is an optional
 * opacity given as a string.
 */
using System;
using System.Globalization;
using System.Windows.Data;

namespace BrabeTia.Desktop.Converters
{
    public class BoolToOpacityConverter : IMultiValueConverter
    {
        private const double DefaultInactiveOpacity = 0.7;

        public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                var active = (bool)values[0];
                // Only a parsable string is used; a missing, non-string or unparsable second value
                // falls back to 0.7.
                if (!double.TryParse(values[1] as string, out double otherOpacity))
                {
                    otherOpacity = DefaultInactiveOpacity;
                }
                // A true flag selects the reduced opacity, and false gives full opacity 1.
                return active ? otherOpacity : 1;
            }
            catch
            {
                // A missing or non-bool first value also yields full opacity.
                return 1;
            }
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
