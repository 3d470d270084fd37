/*
 * Hands a new NotEmptyStringToVisibilityConverter to SomethingToVisibilityConverterBase, which
 * does all conversion.
 */
using BrabeTia.MvvmApp.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeNotEmptyStringToVisibilityConverter : SomethingToVisibilityConverterBase
    {
        public NativeNotEmptyStringToVisibilityConverter() : base(new NotEmptyStringToVisibilityConverter())
        {
        }
    }
}
