/*
 * Wraps UIntToWirelessDeviceSerialNumberConverter for WPF XAML through MvxNativeValueConverter;
 * adds no code here.
 */
using BrabeTia.MvvmApp.Converters;
using MvvmCross.Platforms.Wpf.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeUIntToWirelessDeviceSerialNumberConverter : MvxNativeValueConverter<UIntToWirelessDeviceSerialNumberConverter>
    {
    }
}
