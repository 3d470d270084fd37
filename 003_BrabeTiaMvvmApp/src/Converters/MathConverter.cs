/*
 * Adds a numeric offset passed as the binding parameter, and subtracts it on the way back.
 */
using System;
using System.Globalization;
using MvvmCross.Converters;

namespace BrabeTia.MvvmApp.Converters
{
    public class MathConverter : MvxValueConverter<double, double>
    {
        protected override double Convert(double value, Type targetType, object parameter, CultureInfo culture)
        {
            // The parameter must be a numeric string, read in invariant culture: "10" turns 5 into
            // 15, and ConvertBack turns 15 into 5 again.
            return (value + double.Parse(parameter as string, NumberStyles.Any, CultureInfo.InvariantCulture));
        }

        protected override double ConvertBack(double value, Type targetType, object parameter, CultureInfo culture)
        {
            return (value - double.Parse(parameter as string, NumberStyles.Any, CultureInfo.InvariantCulture));
        }
    }
}
