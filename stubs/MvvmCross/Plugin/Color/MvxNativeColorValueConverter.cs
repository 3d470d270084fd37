// Stand-in for the MvvmCross Color plugin (MvvmCross.Plugin.Color) on System.Drawing.Color.
using System;
using System.Drawing;
using System.Globalization;
using MvvmCross.Converters;

namespace MvvmCross.Plugin.Color
{
    /// <summary>The platform's colour mapping (System.Drawing.Color to its own colour type).</summary>
    public interface IMvxNativeColor
    {
        object ToNative(System.Drawing.Color color);
    }

    /// <summary>
    /// The subclass picks a colour; it is handed on through the IMvxNativeColor registered in IoC, or as the
    /// System.Drawing.Color itself where none is registered.
    /// </summary>
    public abstract class MvxNativeColorValueConverter : MvxValueConverter<System.Drawing.Color, object>
    {
        protected abstract System.Drawing.Color Convert(System.Drawing.Color value, object parameter, CultureInfo culture);

        protected override object Convert(System.Drawing.Color value, Type targetType, object parameter, CultureInfo culture)
        {
            var color = Convert(value, parameter, culture);
            var ioc = Mvx.IoCProvider;
            return ioc.CanResolve<IMvxNativeColor>() ? ioc.Resolve<IMvxNativeColor>().ToNative(color) : color;
        }
    }
}
