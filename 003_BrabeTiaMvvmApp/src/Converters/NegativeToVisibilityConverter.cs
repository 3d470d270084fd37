/*
 * Collapses an int binding when the value is negative, so -1 hides while 0 and above show.
 */
using System;
using System.Globalization;
using MvvmCross.Plugin.Visibility;
using MvvmCross.UI;

namespace BrabeTia.MvvmApp.Converters
{
    public class NegativeToVisibilityConverter : MvxBaseVisibilityValueConverter<int>
    {
        protected override MvxVisibility Convert(int value, object parameter, CultureInfo culture)
        {
            return value >= 0 ? MvxVisibility.Visible : MvxVisibility.Collapsed;
        }
    }
}
