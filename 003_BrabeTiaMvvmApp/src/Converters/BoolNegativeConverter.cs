/*
 * Inverts a bool in both directions, so a two-way binding through it stays consistent: true shows
 * as false, and false sent back becomes true.
 */
using MvvmCross.Converters;
using System;
using System.Globalization;

namespace BrabeTia.MvvmApp.Converters
{
    public class BoolNegativeConverter : MvxValueConverter<bool, bool>
    {
        protected override bool Convert(bool value,
           Type targetType,
           object parameter,
           CultureInfo culture)
        {
            return !value;
        }

        protected override bool ConvertBack(bool value,
           Type targetType,
           object parameter,
           CultureInfo culture)
        {
            return !value;
        }
    }
}
