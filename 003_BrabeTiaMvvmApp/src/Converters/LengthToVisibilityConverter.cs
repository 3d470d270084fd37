/*
 * Shows a string only when it has at least one character; null and empty give Hidden rather than
 * Collapsed, and a single space still shows.
 */
using System.Globalization;
using MvvmCross.Plugin.Visibility;
using MvvmCross.UI;

namespace BrabeTia.MvvmApp.Converters
{
    public class LengthToVisibilityConverter : MvxBaseVisibilityValueConverter<string>
    {
        protected override MvxVisibility Convert(string value, object parameter, CultureInfo culture)
        {
            return !string.IsNullOrEmpty(value) ? MvxVisibility.Visible : MvxVisibility.Hidden;
        }
    }
}
