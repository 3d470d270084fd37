/*
 * Hides a string once it has text, as Hidden rather than Collapsed; null or empty gives Visible,
 * the inverse of LengthToVisibilityConverter.
 */
using System;
using System.Globalization;
using MvvmCross.Plugin.Visibility;
using MvvmCross.UI;

namespace BrabeTia.MvvmApp.Converters
{
    public class NotEmptyStringToVisibilityHiddenConverter : MvxBaseVisibilityValueConverter<string>
    {
        protected override MvxVisibility Convert(string value, object parameter, CultureInfo culture)
        {
            return !string.IsNullOrEmpty(value) ? MvxVisibility.Hidden : MvxVisibility.Visible;
        }
    }
}
