/*
 * Hands a new EmptyStringToVisibilityConverter to SomethingToVisibilityConverterBase, which does
 * all conversion.
 */
using BrabeTia.MvvmApp.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeEmptyStringToVisibilityConverter : SomethingToVisibilityConverterBase
    {
        public NativeEmptyStringToVisibilityConverter() : base(new EmptyStringToVisibilityConverter())
        {
        }
    }
}
