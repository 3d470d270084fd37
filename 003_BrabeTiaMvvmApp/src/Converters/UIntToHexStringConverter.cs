/*
 * Shows a uint as hex text through GaltaLio and parses edited hex back, using 0 for blank or
 * unparsable text.
 */
using System;
using System.Globalization;
using System.Security.Principal;
using GaltaLio.Utils;
using MvvmCross.Converters;

namespace BrabeTia.MvvmApp.Converters
{
    public class UIntToHexStringConverter : MvxValueConverter<UInt32, String>
    {
        protected override string Convert(uint value, Type targetType, object parameter, CultureInfo culture)
        {
            return GaltaLio.Utils.Converters.ToHexString(value);
        }

        protected override UInt32 ConvertBack(string value, Type targetType, object parameter, CultureInfo culture)
        {
            uint tmp = 0;
            if (!string.IsNullOrWhiteSpace(value))
            {
                try
                {
                    // Only bare hex digits parse: "1A" gives 26 and "FFFFFFFF" gives 4294967295,
                    // while "0x1A", a minus sign or a value past 32 bits throws and leaves 0.
                    tmp = UInt32.Parse(value, NumberStyles.HexNumber);
                }
                catch (Exception)
                {
                }
            }

            return tmp;
        }
    }
}
