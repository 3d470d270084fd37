/*
 * Maps a bool to visibility with Hidden as the off state: true gives Visible and false gives
 * Hidden.
 */
using MvvmCross.Plugin.Visibility;
using System;
using System.Globalization;

namespace BrabeTia.MvvmApp.Converters
{
    public sealed class BoolToVisibilityHiddenConverter : MvxBaseVisibilityValueConverter<bool>
    {
        protected override MvvmCross.UI.MvxVisibility Convert(bool value, object parameter, CultureInfo culture)
        {
            return value ? MvvmCross.UI.MvxVisibility.Visible : MvvmCross.UI.MvxVisibility.Hidden;
        }
    }
}
