/*
 * Shows an enum value as the text Functions.EnumDescriptionToString builds from it; on the way
 * back only enum values are recast.
 */
using System;
using System.Globalization;
using GaltaLio.Utils;
using MvvmCross.Converters;

namespace BrabeTia.MvvmApp.Converters
{
    public class EnumDescriptionToStringConverter : IMvxValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return Functions.EnumDescriptionToString(value);
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // An enum is recast to targetType with the same underlying number; any other value,
            // such as edited text, is returned as it is.
            if (value is Enum)
            {
                return Enum.ToObject(targetType, value);
            }

            return value;
        }
    }
}
