/*
 * One-way binding converter that re-cases string values according to the WinForms CharacterCasing
 * setting in Case.
 */
using System;
using System.Globalization;
using System.Windows.Data;
using System.Windows.Forms;

namespace BrabeTia.Desktop.Converters
{
    public class CaseConverter : IValueConverter
    {
        public CharacterCasing Case { get; set; }

        public CaseConverter()
        {
            // Upper is the default, so a converter declared without setting Case upper-cases its
            // input.
            Case = CharacterCasing.Upper;
        }

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Non-string input, including null, gives an empty string instead of passing the value
            // through.
            if (value is string svalue)
            {
                switch (Case)
                {
                    case CharacterCasing.Lower:
                        // ToLower and ToUpper use the current thread culture, not the culture
                        // argument of the binding.
                        return svalue.ToLower();
                    case CharacterCasing.Normal:
                        return svalue;
                    case CharacterCasing.Upper:
                        return svalue.ToUpper();
                    default:
                        return svalue;
                }
            }
            return string.Empty;

        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
