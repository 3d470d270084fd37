// Stand-in for the MvvmCross Visibility plugin (MvvmCross.Plugin.Visibility): visibility converters.
using System;
using System.Globalization;
using MvvmCross.Converters;
using MvvmCross.UI;

namespace MvvmCross.Plugin.Visibility
{
    /// <summary>
    /// The subclass decides an MvxVisibility; it is handed on as the platform's value through the
    /// IMvxNativeVisibility registered in IoC, or as the MvxVisibility itself where none is registered.
    /// </summary>
    public abstract class MvxBaseVisibilityValueConverter<T> : MvxValueConverter<T, object>
    {
        protected abstract MvxVisibility Convert(T value, object parameter, CultureInfo culture);

        protected override object Convert(T value, Type targetType, object parameter, CultureInfo culture)
        {
            var visibility = Convert(value, parameter, culture);
            var ioc = Mvx.IoCProvider;
            return ioc.CanResolve<IMvxNativeVisibility>() ? ioc.Resolve<IMvxNativeVisibility>().ToNative(visibility) : visibility;
        }
    }

    public abstract class MvxBaseVisibilityValueConverter : MvxBaseVisibilityValueConverter<object>
    {
    }
}
