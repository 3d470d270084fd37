/*
 * Wraps TenMillisecondToMinutesConverter for WPF XAML through MvxNativeValueConverter; adds no
 * code.
 */
using BrabeTia.MvvmApp.Converters;
using MvvmCross.Platforms.Wpf.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeTenMillisecondToMinutesConverter : MvxNativeValueConverter<TenMillisecondToMinutesConverter>
    {
    }
}
