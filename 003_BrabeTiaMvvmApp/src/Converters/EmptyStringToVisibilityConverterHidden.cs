/*
 * Gives Hidden for a null or empty string and Visible otherwise; a string of spaces is not empty,
 * so it shows.
 */
using MvvmCross.Plugin.Visibility;
using System;
using System.Globalization;

namespace BrabeTia.MvvmApp.Converters
{
    public class EmptyStringToVisibilityConverterHidden : MvxBaseVisibilityValueConverter<string>
    {
        protected override MvvmCross.UI.MvxVisibility Convert(string value, object parameter, CultureInfo culture)
        {
            return string.IsNullOrEmpty(value) ? MvvmCross.UI.MvxVisibility.Hidden : MvvmCross.UI.MvxVisibility.Visible;
        }
    }
}
