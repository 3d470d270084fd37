/*
 * Turns any bound value into display text: a list group item shows its GroupTitle, any other
 * non-null value its ToString result, and null an empty string.
 */
using GaltaLio.Domain;
using MvvmCross.Converters;
using System;
using System.Globalization;

namespace BrabeTia.MvvmApp.Converters
{
    public class AnythingToStringConverter : IMvxValueConverter
    {
        public object Convert(object value, Type targetType,
            object parameter, CultureInfo culture)
        {
            if (value is IListGroupItem listGroup)
            {
                return listGroup.GroupTitle;
            }
            else if (value != null)
            {
                return value.ToString();
            }
            return string.Empty;
        }

        /// <summary>
        /// Hands the value back unchanged, so a two-way binding gets the displayed text, not the
        /// original object.
        /// </summary>
        public object ConvertBack(object value, Type targetType,
            object parameter, CultureInfo culture)
        {
            return value;
        }
    }
}
