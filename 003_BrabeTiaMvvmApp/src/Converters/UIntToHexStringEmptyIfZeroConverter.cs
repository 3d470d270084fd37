/*
 * Works like UIntToHexStringConverter, except that 0 is shown as an empty field instead of a hex
 * digit.
 */
using System;
using System.Globalization;
using System.Security.Principal;
using GaltaLio.Utils;
using MvvmCross.Converters;

namespace BrabeTia.MvvmApp.Converters
{
    public class UIntToHexStringEmptyIfZeroConverter : MvxValueConverter<UInt32, String>
    {
        protected override string Convert(uint value, Type targetType, object parameter, CultureInfo culture)
        {
            // Blank text parses back to 0, so an empty field round-trips to 0, and 0 back to
            // empty.
            return value == 0 ? "" : GaltaLio.Utils.Converters.ToHexString(value);
        }

        protected override UInt32 ConvertBack(string value, Type targetType, object parameter, CultureInfo culture)
        {
            uint tmp = 0;
            if (!string.IsNullOrWhiteSpace(value))
            {
                try
                {
                    // Only bare hex digits are accepted; "0x10" or a value past 32 bits fails and
                    // is read as 0, just like blank text.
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
