using System;
using System.Globalization;
using GaltaLio.Utils;
using MvvmCross.Converters;

namespace BrabeTia.MvvmApp.Converters
{
    public class TenMillisecondToHoursConverter : MvxValueConverter<long, long>
    {
        protected override long Convert(long value, Type targetType, object parameter, CultureInfo culture)
        {
            // The value is in units of ten milliseconds and the unit arithmetic is left to
            // GaltaLio.
            return GaltaLio.Utils.Converters.TenMilisecondsToHours(value);
        }
        protected override long ConvertBack(long value, Type targetType, object parameter, CultureInfo culture)
        {
            // Any rounding in Convert means a round trip may not give back the original count.
            return GaltaLio.Utils.Converters.HoursToTenMiliseconds(value);
        }
    }
}
