/*
 * Shows an int as hex text through GaltaLio and parses edited text back as hex, falling back to 0.
 */
using System;
using System.Globalization;
using GaltaLio.Utils;
using MvvmCross.Converters;

namespace BrabeTia.MvvmApp.Converters
{
    public class IntToHexStringConverter : MvxValueConverter<int, string>
    {
        protected override string Convert(int value, Type targetType, object parameter, CultureInfo culture)
        {
            // The hex formatting is left entirely to GaltaLio.Utils.Converters.ToHexString.
            return GaltaLio.Utils.Converters.ToHexString(value);
        }

        protected override int ConvertBack(string value, Type targetType, object parameter, CultureInfo culture)
        {
            // 0 is the result for null, blank or unparsable text.
            var tmp = 0;
            if (!string.IsNullOrWhiteSpace(value))
            {
                try
                {
                    // HexNumber takes bare digits with optional surrounding spaces: "FF" gives 255
                    // and "FFFFFFFF" gives -1, while "0x1A" or a value too large for 32 bits
                    // throws and leaves 0.
                    tmp = int.Parse(value, NumberStyles.HexNumber);
                }
                catch (Exception)
                {
                }
            }

            return tmp;
        }
    }
}
