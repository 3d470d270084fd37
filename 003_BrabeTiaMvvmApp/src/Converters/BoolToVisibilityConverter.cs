/*
 * Maps a bool to visibility: true gives Visible and false gives Collapsed, the mirror of the
 * negative converter.
 */
using MvvmCross.Plugin.Visibility;
using System;
using System.Globalization;

namespace BrabeTia.MvvmApp.Converters
{
    public class BoolToVisibilityConverter : MvxBaseVisibilityValueConverter<bool>
    {
        protected override MvvmCross.UI.MvxVisibility Convert(bool value, object parameter, CultureInfo culture)
        {
            return value ? MvvmCross.UI.MvxVisibility.Visible : MvvmCross.UI.MvxVisibility.Collapsed;
        }
    }
}
