/*
 * Shows a Uri as text and turns non-empty text back into an absolute Uri; null and empty map to
 * each other.
 */
using System;
using System.Globalization;
using MvvmCross.Converters;

namespace BrabeTia.MvvmApp.Converters
{
    public class UriToStringConverter : MvxValueConverter<Uri, string>
    {
        protected override string Convert(Uri value, Type targetType, object parameter, CultureInfo culture)
        {
            if (value != null)
            {
                return value.ToString();
            }

            return string.Empty;
        }

        protected override Uri ConvertBack(string value, Type targetType, object parameter, CultureInfo culture)
        {
            if (!string.IsNullOrEmpty(value))
            {
                // Text that is not an absolute URI, such as "page.html" or a lone space, makes the
                // constructor throw UriFormatException, which is not caught here.
                return new Uri(value, UriKind.Absolute);
            }

            return null;
        }
    }
}
