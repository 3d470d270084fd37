/*
 * Inverse of the empty-string check: any non-empty string, even " ", gives Collapsed, while null
 * or empty gives Visible.
 */
using MvvmCross.Plugin.Visibility;
using System;
using System.Globalization;

namespace BrabeTia.MvvmApp.Converters
{
    public class NotEmptyStringToVisibilityConverter : MvxBaseVisibilityValueConverter<string>
    {
        protected override MvvmCross.UI.MvxVisibility Convert(string value, object parameter, CultureInfo culture)
        {
            return !string.IsNullOrEmpty(value) ? MvvmCross.UI.MvxVisibility.Collapsed : MvvmCross.UI.MvxVisibility.Visible;
        }
    }
}
