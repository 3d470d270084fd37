/*
 * A WPF converter that turns the bound value into a double using a dot-decimal format and
 * optionally scales it by a number from the parameter, written as number or number|operation.
 * ConvertBack is not supported.
 */
using System;
using System.Globalization;
using System.Windows.Data;
using BrabeTia.Desktop.Utils;
using GaltaLio.Utils;

namespace BrabeTia.Desktop.Converters
{
    public class PercentageConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            var doubleValue = System.Convert.ToDouble(value, Constants.FormatProviderWithDot);
            if (parameter is string parameterStr && !string.IsNullOrEmpty(parameter as string))
            {
                var parameters = parameterStr.Split('|');
                // The operation part is lowercased; with no second part it defaults to multiply,
                // so a value of 0.25 with parameter 100 returns 25.
                var parameter2 = parameters.Length > 1 ? parameters[1].ToLower() : WpfConstants.ConversionOperationMultiply;
                var operationValue = System.Convert.ToDouble(parameters[0], Constants.FormatProviderWithDot);
                // An operation matching neither constant falls through and returns the unscaled
                // value; dividing by 0 gives infinity.
                if (parameter2 == WpfConstants.ConversionOperationDivide)
                {
                    return doubleValue / operationValue;
                }
                else if (parameter2 == WpfConstants.ConversionOperationMultiply)
                {
                    return doubleValue * operationValue;
                }
            }
            return doubleValue;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)     
        {
            throw new NotSupportedException();
        }
    }
}
