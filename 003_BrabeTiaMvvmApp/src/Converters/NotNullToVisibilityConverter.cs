/*
 * Picks one of two settable visibilities by whether the bound value is null; by default a non-null
 * value collapses and null shows.
 */
using System.Globalization;
using MvvmCross.Plugin.Visibility;
using MvvmCross.UI;

namespace BrabeTia.MvvmApp.Converters
{
    public class NotNullToVisibilityConverter : MvxBaseVisibilityValueConverter
    {
        public NotNullToVisibilityConverter()
        {
            TrueValue = MvxVisibility.Collapsed;
            FalseValue = MvxVisibility.Visible;
        }

        /// <summary>
        /// Result for any non-null value, including 0 or an empty string; defaults to Collapsed.
        /// </summary>
        public MvxVisibility TrueValue
        {
            get;
            set;
        }

        /// <summary>
        /// Result for null; defaults to Visible.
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
