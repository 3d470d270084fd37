/*
 * Shows an int as decimal text and reads edited text back, so a half-typed or invalid entry
 * becomes 0 instead of an error.
 */
using System;
using System.Globalization;
using MvvmCross.Converters;

namespace BrabeTia.MvvmApp.Converters
{

    public class IntToStringConverter : MvxValueConverter<int, string>
    {

        protected override string Convert(int value, Type targetType, Object parameter, CultureInfo culture)
        {
            return value.ToString();
        }

        protected override int ConvertBack(string value, Type targetType, Object parameter, CultureInfo culture)
        {
            var tmp = 0;
            if (!string.IsNullOrWhiteSpace(value))
            {
                try
                {
                    // Parsing uses the current culture; "abc", or "3000000000" (past
                    // int.MaxValue), throws and is caught, so tmp keeps 0.
                    tmp = int.Parse(value);
                }
                catch (Exception)
                {
                }
            }
            
            return tmp;
        }
    }

}
