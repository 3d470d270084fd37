/*
 * Collapses a view when the string is null or empty; whitespace such as " " counts as text and
 * stays Visible.
 */
using MvvmCross.Plugin.Visibility;
using System.Globalization;

namespace BrabeTia.MvvmApp.Converters
{
    public class EmptyStringToVisibilityConverter : MvxBaseVisibilityValueConverter<string>
    {
        protected override MvvmCross.UI.MvxVisibility Convert(string value, object parameter, CultureInfo culture)
        {
            return string.IsNullOrEmpty(value) ? MvvmCross.UI.MvxVisibility.Collapsed : MvvmCross.UI.MvxVisibility.Visible;
        }
    }
}
