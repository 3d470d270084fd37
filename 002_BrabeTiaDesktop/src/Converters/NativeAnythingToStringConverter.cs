/*
 * Wraps AnythingToStringConverter for WPF XAML through MvvmCross's MvxNativeValueConverter; adds
 * no code.
 */
using BrabeTia.MvvmApp.Converters;
using MvvmCross.Platforms.Wpf.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeAnythingToStringConverter : MvxNativeValueConverter<AnythingToStringConverter>
    {
    }
}
