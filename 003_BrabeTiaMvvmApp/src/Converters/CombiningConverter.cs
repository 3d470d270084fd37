/*
 * Chains up to three converters into one, feeding each result to the next in slot order, with any
 * unset slot passing its input through unchanged. For example, with Converter1 a
 * BoolNegativeConverter, Converter2 an AnythingToStringConverter and Converter3 unset, true
 * becomes false and then the text "False".
 */
using MvvmCross.Converters;
using System;
using System.Globalization;

namespace BrabeTia.MvvmApp.Converters
{
    public class CombiningConverter : IMvxValueConverter
    {
        public IMvxValueConverter Converter1 { get; set; }
        public IMvxValueConverter Converter2 { get; set; }
        public IMvxValueConverter Converter3 { get; set; }

        public object Convert(object value, Type targetType,
            object parameter, CultureInfo culture)
        {
            var value1 = Converter1 != null ? Converter1.Convert(value, targetType, parameter, culture) : value;
            value1 = Converter2 != null ?
                                 Converter2.Convert(value1, targetType, parameter, culture) : value1;
            value1 = Converter3 != null ?
                                 Converter3.Convert(value1, targetType, parameter, culture) : value1;
            return value1;
        }

        /// <summary>
        /// Every stage, forward and back, gets the same targetType and parameter that the binding
        /// passed in, not a type matched to the neighbouring stage.
        /// </summary>
        public object ConvertBack(object value, Type targetType,
            object parameter, CultureInfo culture)
        {
            // Walks the converters in reverse order, 3 then 2 then 1, each skipped when null.
            var value1 = Converter3 != null ? Converter3.ConvertBack(value, targetType, parameter, culture) : value;
            value1 = Converter2 != null ?
                                 Converter2.ConvertBack(value1, targetType, parameter, culture) : value1;
            value1 = Converter1 != null ?
                                 Converter1.ConvertBack(value1, targetType, parameter, culture) : value1;
            return value1;
        }
    }
}
