/*
 * Hands a new NotEmptyStringToVisibilityHiddenConverter to SomethingToVisibilityConverterBase,
 * which does all conversion.
 */
using BrabeTia.MvvmApp.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeNotEmptyStringToVisibilityHiddenConverter : SomethingToVisibilityConverterBase
    {
        public NativeNotEmptyStringToVisibilityHiddenConverter() : base(new NotEmptyStringToVisibilityHiddenConverter())
        {
        }
    }
}
