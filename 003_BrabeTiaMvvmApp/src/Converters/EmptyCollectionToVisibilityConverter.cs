/*
 * Four visibility converters that test a sequence with Any and map the answer onto the settable
 * TrueValue and FalseValue properties. TrueValue is used when the sequence has at least one
 * element, FalseValue when it is empty, and FalseValue also whenever evaluating it throws, which
 * is what a null reaching Any produces. The defaults differ per class: the first two use Visible
 * and Collapsed, the last two Visible and Hidden, and the NotEmpty variants swap them so a
 * non-empty sequence hides the view. Because both properties have public setters, code can
 * reassign them after construction.
 */
using MvvmCross.Plugin.Visibility;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace BrabeTia.MvvmApp.Converters
{
    /// <summary>
    /// Non-empty gives Visible; empty gives Collapsed, and a null makes Any throw, which the catch
    /// also turns into Collapsed.
    /// </summary>
    public class EmptyCollectionToVisibilityConverter : MvxBaseVisibilityValueConverter<IEnumerable<object>>
    {
        public MvvmCross.UI.MvxVisibility TrueValue { get; set; }
        public MvvmCross.UI.MvxVisibility FalseValue { get; set; }

        public EmptyCollectionToVisibilityConverter()
        {
            TrueValue = MvvmCross.UI.MvxVisibility.Visible;
            FalseValue = MvvmCross.UI.MvxVisibility.Collapsed;
        }

        protected override MvvmCross.UI.MvxVisibility Convert(IEnumerable<object> value, object parameter, CultureInfo culture)
        {
            try
            {
                return value.Any() ? TrueValue : FalseValue;
            }
            catch
            {
                return FalseValue;
            }
        }
    }

    /// <summary>
    /// Non-empty gives Collapsed; empty gives Visible, and null is caught by the explicit check
    /// before Any runs.
    /// </summary>
    public class NotEmptyCollectionToVisibilityConverter : MvxBaseVisibilityValueConverter<IEnumerable<object>>
    {
        public MvvmCross.UI.MvxVisibility TrueValue { get; set; }
        public MvvmCross.UI.MvxVisibility FalseValue { get; set; }

        public NotEmptyCollectionToVisibilityConverter()
        {
            TrueValue = MvvmCross.UI.MvxVisibility.Collapsed;
            FalseValue = MvvmCross.UI.MvxVisibility.Visible;
        }

        protected override MvvmCross.UI.MvxVisibility Convert(IEnumerable<object> value, object parameter, CultureInfo culture)
        {
            if (value == null)
            {
                return FalseValue;
            }
            try
            {
                return value != null && value.Any() ? TrueValue : FalseValue;
            }
            catch
            {
                return FalseValue;
            }
        }
    }

    /// <summary>
    /// Non-empty gives Visible; empty or null gives Hidden.
    /// </summary>
    public class EmptyCollectionToVisibilityHiddenConverter : MvxBaseVisibilityValueConverter<IEnumerable<object>>
    {
        public MvvmCross.UI.MvxVisibility TrueValue { get; set; }
        public MvvmCross.UI.MvxVisibility FalseValue { get; set; }

        public EmptyCollectionToVisibilityHiddenConverter()
        {
            TrueValue = MvvmCross.UI.MvxVisibility.Visible;
            FalseValue = MvvmCross.UI.MvxVisibility.Hidden;
        }

        protected override MvvmCross.UI.MvxVisibility Convert(IEnumerable<object> value, object parameter, CultureInfo culture)
        {
            try
            {
                return value != null && value.Any() ? TrueValue : FalseValue;
            }
            catch
            {
                return FalseValue;
            }
        }
    }

    /// <summary>
    /// Non-empty gives Hidden; empty gives Visible, and a null makes Any throw, which the catch
    /// also turns into Visible.
    /// </summary>
    public class NotEmptyCollectionToVisibilityHiddenConverter : MvxBaseVisibilityValueConverter<IEnumerable<object>>
    {
        public MvvmCross.UI.MvxVisibility TrueValue { get; set; }
        public MvvmCross.UI.MvxVisibility FalseValue { get; set; }

        public NotEmptyCollectionToVisibilityHiddenConverter()
        {
            TrueValue = MvvmCross.UI.MvxVisibility.Hidden;
            FalseValue = MvvmCross.UI.MvxVisibility.Visible;
        }

        protected override MvvmCross.UI.MvxVisibility Convert(IEnumerable<object> value, object parameter, CultureInfo culture)
        {
            try
            {
                return value.Any() ? TrueValue : FalseValue;
            }
            catch
            {
                return FalseValue;
            }
        }
    }
}
