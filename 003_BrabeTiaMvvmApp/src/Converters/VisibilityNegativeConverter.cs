/*
 * Inverts a visibility value: Visible becomes Collapsed, and both Collapsed and Hidden become
 * Visible.
 */
using System;
using System.Globalization;
using MvvmCross.Plugin.Visibility;
using MvvmCross.UI;

namespace BrabeTia.MvvmApp.Converters
{
    public class VisibilityNegativeConverter : MvxBaseVisibilityValueConverter<MvxVisibility>
    {
        protected override MvxVisibility Convert(MvxVisibility value, object parameter, CultureInfo culture)
        {
            return Negative(value);
        }

        MvxVisibility Negative(MvxVisibility input)
        {
            // Hidden is not kept, so inverting Hidden twice yields Collapsed.
            return input == MvxVisibility.Visible ? MvxVisibility.Collapsed : MvxVisibility.Visible;
        }
    }
}
