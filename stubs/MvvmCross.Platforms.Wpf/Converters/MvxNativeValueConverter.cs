// Stand-in for MvvmCross.Platforms.Wpf.Converters: MvxNativeValueConverter hands a WPF binding's
// conversions to a wrapped MvvmCross IMvxValueConverter; MvxNativeValueConverter<T> wraps a new T.
using System;
using System.Globalization;
using System.Windows.Data;
using MvvmCross.Converters;

namespace MvvmCross.Platforms.Wpf.Converters
{
    public class MvxNativeValueConverter : IValueConverter
    {
        public MvxNativeValueConverter(IMvxValueConverter wrapped)
        {
            Wrapped = wrapped;
        }

        protected IMvxValueConverter Wrapped { get; }

        public virtual object Convert(object value, Type targetType, object parameter, CultureInfo culture) =>
            Wrapped.Convert(value, targetType, parameter, culture);

        public virtual object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture) =>
            Wrapped.ConvertBack(value, targetType, parameter, culture);
    }

    public class MvxNativeValueConverter<T> : MvxNativeValueConverter where T : IMvxValueConverter, new()
    {
        public MvxNativeValueConverter() : base(new T())
        {
        }

        protected new T Wrapped => (T)base.Wrapped;
    }
}
