/*
 * Shows a double with one decimal and reads typed text back, falling back to 0.0 when the text is
 * blank or cannot be parsed.
 */
using MvvmCross.Converters;
using System;
using System.Globalization;

namespace BrabeTia.MvvmApp.Converters
{
    public class DoubleToStringConverter : MvxValueConverter<double, string>
    {
        protected override string Convert(double value, Type targetType,
            object parameter, CultureInfo culture)
        {
            // "F1" rounds to one decimal, so 3.14159 shows as "3.1".
            return value.ToString("F1");
        }

        protected override double ConvertBack(string value, Type targetType,
            object parameter, CultureInfo culture)
        {
            // Stays 0.0 for null, whitespace or text such as "abc" that double.Parse rejects,
            // since the catch swallows the failure.
            var result = 0.0;
            if (!string.IsNullOrWhiteSpace(value))
            {
                try
                {
                    // Parsed in the current culture, the one Convert formats in.
                    result = double.Parse(value);
                }
                catch (Exception)
                {
                }
            }
            return result;
        }
    }
}
