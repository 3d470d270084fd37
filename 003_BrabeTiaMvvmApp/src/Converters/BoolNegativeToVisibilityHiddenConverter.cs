/*
 * Maps a bool to visibility inverted, with Hidden rather than Collapsed as the off state: true
 * gives Hidden, false gives Visible.
 */
using MvvmCross.Plugin.Visibility;
using System;
using System.Globalization;

namespace BrabeTia.MvvmApp.Converters
{
    public sealed class BoolNegativeToVisibilityHiddenConverter : MvxBaseVisibilityValueConverter<bool>
    {
        protected override MvvmCross.UI.MvxVisibility Convert(bool value, object parameter, CultureInfo culture)
        {
            return value ? MvvmCross.UI.MvxVisibility.Hidden : MvvmCross.UI.MvxVisibility.Visible;
        }
    }
}
