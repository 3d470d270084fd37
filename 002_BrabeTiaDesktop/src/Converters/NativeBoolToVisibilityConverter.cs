/*
 * Exposes the shared project's bool-to-visibility converters as native WPF converters through
 * MvvmCross. Each concrete class only chooses which cross-platform converter to wrap. The abstract
 * base forwards Convert with the target type forced to Visibility. ConvertBack is passed through
 * unchanged to the wrapped converter.
 */
using BrabeTia.MvvmApp.Converters;
using MvvmCross.Platforms.Wpf.Converters;
using System;
using System.Globalization;
using System.Windows;

namespace BrabeTia.Desktop.Converters
{
    public class NativeBoolToVisibilityConverter : SomethingToVisibilityConverterBase
    {
        public NativeBoolToVisibilityConverter() : base(new BoolToVisibilityConverter()) { }
    }

    public class NativeBoolNegativeToVisibilityConverter : SomethingToVisibilityConverterBase
    {
        public NativeBoolNegativeToVisibilityConverter() : base(new BoolNegativeToVisibilityConverter()) { }
    }

    public class NativeBoolToVisibilityHiddenConverter : SomethingToVisibilityConverterBase
    {
        public NativeBoolToVisibilityHiddenConverter() : base(new BoolToVisibilityHiddenConverter()) { }
    }

    public class NativeBoolNegativeToVisibilityHiddenConverter : SomethingToVisibilityConverterBase
    {
        public NativeBoolNegativeToVisibilityHiddenConverter() : base(new BoolNegativeToVisibilityHiddenConverter()) { }
    }

    public abstract class SomethingToVisibilityConverterBase : MvxNativeValueConverter
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // The binding's target type is replaced with Visibility, so the wrapped converter is
            // always asked for a visibility value.
            return Wrapped.Convert(value, typeof(Visibility), parameter, culture);
        }
        public override object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // ConvertBack keeps the type the binding supplies, because the result goes back to the
            // source property.
            return Wrapped.ConvertBack(value, targetType, parameter, culture);
        }

        protected SomethingToVisibilityConverterBase(MvvmCross.Converters.IMvxValueConverter wrapped) : base(wrapped)
        {
        }
    }
}
