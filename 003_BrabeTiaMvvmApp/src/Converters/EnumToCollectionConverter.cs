/*
 * Turns a bound enum value into a new list holding every member of that value's enum type.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using MvvmCross.Converters;

namespace BrabeTia.MvvmApp.Converters
{
    public class EnumToCollectionConverter : MvxValueConverter<Enum, ICollection<Enum>>
    {
        protected override ICollection<Enum> Convert(Enum value, Type targetType, object parameter, CultureInfo culture)
        {
            // The enum type comes from the bound value itself, so a value must be present; members
            // appear in the order Enum.GetValues returns them.
            return new List<Enum>(Enum.GetValues(value.GetType()).Cast<Enum>().ToList());
        }

        protected override Enum ConvertBack(ICollection<Enum> value, Type targetType, object parameter, CultureInfo culture)
        {
            return null;
        }
    }
}
