/*
 * Wraps MathConverter for WPF bindings through MvxNativeValueConverter; adds no code.
 */
using BrabeTia.MvvmApp.Converters;
using MvvmCross.Platforms.Wpf.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeMathConverter : MvxNativeValueConverter<MathConverter>
    {
    }
}
