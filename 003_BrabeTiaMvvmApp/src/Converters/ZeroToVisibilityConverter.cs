/*
 * Shows an int unless it is 0, which gives Hidden rather than Collapsed; negatives such as -3
 * count as non-zero and show.
 */
using System;
using System.Globalization;
using MvvmCross.Plugin.Visibility;
using MvvmCross.UI;

namespace BrabeTia.MvvmApp.Converters
{
    public class ZeroToVisibilityConverter : MvxBaseVisibilityValueConverter<int>
    {
        protected override MvxVisibility Convert(int value, object parameter, CultureInfo culture)
        {
            return value != 0 ? MvxVisibility.Visible : MvxVisibility.Hidden;
        }
    }
}
