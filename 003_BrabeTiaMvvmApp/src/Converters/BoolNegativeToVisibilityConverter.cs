/*
 * Maps a bool to visibility inverted: true gives Collapsed and false gives Visible, the mirror of
 * BoolToVisibilityConverter.
 */
using MvvmCross.Plugin.Visibility;
using System;
using System.Globalization;

namespace BrabeTia.MvvmApp.Converters
{
    public class BoolNegativeToVisibilityConverter : MvxBaseVisibilityValueConverter<bool>
    {
        protected override MvvmCross.UI.MvxVisibility Convert(bool value, object parameter, CultureInfo culture)
        {
            return value ? MvvmCross.UI.MvxVisibility.Collapsed : MvvmCross.UI.MvxVisibility.Visible;
        }
    }
}
