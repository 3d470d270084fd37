/*
 * Converts a short to text one way only, leaving the formatting wholly to GaltaLio's
 * ToA1A8Standard; only Convert is overridden.
 */
using System;
using System.Globalization;
using GaltaLio.Utils;
using MvvmCross.Converters;

namespace BrabeTia.MvvmApp.Converters
{
    public class ShortToA1A8StandardConverter: MvxValueConverter<short, string>
    {
        protected override string Convert(short value, Type targetType, object parameter, CultureInfo culture)
        {
            return GaltaLio.Utils.Converters.ToA1A8Standard(value);
        }
    }
}
