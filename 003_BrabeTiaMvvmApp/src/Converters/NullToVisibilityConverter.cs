/*
 * Uses the same null test as NotNullToVisibilityConverter with the defaults swapped: a non-null
 * value shows and null collapses.
 */
using System.Globalization;
using MvvmCross.Plugin.Visibility;
using MvvmCross.UI;

namespace BrabeTia.MvvmApp.Converters
{
    public class NullToVisibilityConverter : MvxBaseVisibilityValueConverter
    {
        public NullToVisibilityConverter()
        {
            TrueValue = MvxVisibility.Visible;
            FalseValue = MvxVisibility.Collapsed;
        }

        /// <summary>
        /// Result for any non-null value, even 0 or an empty string; can be set after construction
        /// to replace the default Visible.
        /// </summary>
        public MvxVisibility TrueValue
        {
            get;
            set;
        }

        /// <summary>
        /// Result for null; defaults to Collapsed.
        /// </summary>
        public MvxVisibility FalseValue
        {
            get;
            set;
        }

        protected override MvxVisibility Convert(object value, object parameter, CultureInfo culture)
        {
            if (value == null)
                return FalseValue;

            return TrueValue;
        }
    }
}
