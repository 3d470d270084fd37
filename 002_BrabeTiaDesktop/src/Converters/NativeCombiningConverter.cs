/*
 * Wraps CombiningConverter for WPF and exposes its three converter slots as settable properties,
 * so XAML can assign the converters it combines. Each property reads and writes Wrapped directly.
 */
using BrabeTia.MvvmApp.Converters;
using MvvmCross.Converters;
using MvvmCross.Platforms.Wpf.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeCombiningConverter : MvxNativeValueConverter<CombiningConverter>
    {
        public IMvxValueConverter Converter1 { get => Wrapped.Converter1; set => Wrapped.Converter1 = value; }

        public IMvxValueConverter Converter2 { get => Wrapped.Converter2; set => Wrapped.Converter2 = value; }

        public IMvxValueConverter Converter3 { get => Wrapped.Converter3; set => Wrapped.Converter3 = value; }
    }
}
