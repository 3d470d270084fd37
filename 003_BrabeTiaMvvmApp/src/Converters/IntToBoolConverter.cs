/*
 * Maps an int to whether it is non-negative, and maps back to 0 or -1.
 */
using System;
using System.Globalization;
using MvvmCross.Converters;

namespace BrabeTia.MvvmApp.Converters
{
    public class IntToBoolConverter : MvxValueConverter<int, Boolean>
    {
        protected override bool Convert(int value, Type targetType, object parameter, CultureInfo culture)
        {
            // Example: -1 gives false, while 0 and 7 both give true.
            return value >= 0;
        }

        protected override int ConvertBack(bool value, Type targetType, object parameter, CultureInfo culture)
        {
            // Only 0 or -1 come back, so 7 round-trips as true and then 0.
            if (value == true)
            {
                return 0;
            }

            return -1;
        }
    }
}
