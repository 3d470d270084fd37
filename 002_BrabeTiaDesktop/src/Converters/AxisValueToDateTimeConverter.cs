/*
 * Converts an OxyPlot date-axis double into formatted date text for WPF bindings, and parses text
 * back into that axis double in ConvertBack.
 */
using System;
using System.Globalization;
using System.Windows.Data;
using OxyPlot.Axes;

namespace BrabeTia.Desktop.Converters
{
    public class AxisValueToDateTimeConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // The cast throws for anything that is not a boxed double, and the catch below
                // handles it.
                var val = (double)value;

                var pars = $"{parameter}";

                // if parameter is not given show simple date and time
                if (parameter == null)
                {
                    pars = "dd/MM/yyyy\nHH:mm:ss";
                }
                else
                {
                    // A literal "{nl}" token becomes a line break, so "dd/MM{nl}HH:mm" renders the
                    // date and the time on two lines.
                    pars = pars.Replace("{nl}", "\n");
                }

                var dt = DateTimeAxis.ToDateTime(val);
                return dt.ToString(pars);
            }
            catch
            {
                // Any failure returns the current DateTime object rather than a formatted string.
                return DateTime.Now;
            }
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return DateTimeAxis.ToDouble(DateTime.Parse($"{value}"));
        }
    }
}
