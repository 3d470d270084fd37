/*
 * Wraps ShortToA1A8StandardConverter for WPF XAML through MvxNativeValueConverter; adds no code.
 */
using BrabeTia.MvvmApp.Converters;
using MvvmCross.Platforms.Wpf.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeShortToA1A8StandardConverter : MvxNativeValueConverter<ShortToA1A8StandardConverter>
    {
    }
}
