/*
 * Formats a uint as a wireless device serial number and parses text back, both through GaltaLio's
 * Functions.
 */
using System;
using System.Globalization;
using GaltaLio.Utils;
using MvvmCross.Converters;

namespace BrabeTia.MvvmApp.Converters
{
    public class UIntToWirelessDeviceSerialNumberConverter : MvxValueConverter<uint, string>
    {
        protected override string Convert(uint value, Type targetType, object parameter, CultureInfo culture)
        {

            string tmp = "";
            try
            {
                tmp = Functions.WirelessDeviceSerialNumberToString(value, false);
            }
            catch (ArgumentException ex)
            {
                // An ArgumentException from formatting becomes its message with a leading "!", so
                // the field shows the error; other exception types are not caught.
                tmp = "!" + ex.Message;
            }

            return tmp;
        }

        protected override uint ConvertBack(string value, Type targetType, object parameter, CultureInfo culture)
        {
            // No exception is caught here, so any failure while parsing reaches the caller.
            return Functions.StringToWirelessDeviceSerialNumber(value);
        }
    }
}
