/*
 * Shows only the time of day, using the long time pattern "T" of the current thread culture rather
 * than the culture argument.
 */
using MvvmCross.Converters;
using System;
using System.Globalization;

namespace BrabeTia.MvvmApp.Converters
{
    public class DateTimeToTimeConverter : MvxValueConverter<DateTime, string>
    {
        protected override string Convert(DateTime value, Type targetType,
            object parameter, CultureInfo culture)
        {
            return value.ToString("T");
        }
    }
}
