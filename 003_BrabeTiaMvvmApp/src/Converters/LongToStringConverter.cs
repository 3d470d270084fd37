/*
 * Shows a long as decimal text and parses edited text back, giving 0 for blank or unparsable
 * input.
 */
using System;
using System.Globalization;
using MvvmCross.Converters;

namespace BrabeTia.MvvmApp.Converters
{
    public class LongToStringConverter : MvxValueConverter<long, string>
    {
        protected override string Convert(long value, Type targetType, object parameter, CultureInfo culture)
        {
            return value.ToString();
        }

        protected override long ConvertBack(string value, Type targetType, object parameter, CultureInfo culture)
        {
            var tmp = 0L;
            if (!string.IsNullOrWhiteSpace(value))
            {
                try
                {
                    // Parsing uses the current culture; "12a", or a number past long.MaxValue,
                    // throws and is caught, so tmp keeps 0.
                    tmp = long.Parse(value);
                }
                catch (Exception)
                {
                }
            }
            
            return tmp;
        }
    }
}
