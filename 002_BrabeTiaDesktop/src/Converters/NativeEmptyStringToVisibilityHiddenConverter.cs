/*
 * Hands a new EmptyStringToVisibilityConverterHidden to SomethingToVisibilityConverterBase, which
 * does all conversion.
 */
using BrabeTia.MvvmApp.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeEmptyStringToVisibilityHiddenConverter : SomethingToVisibilityConverterBase
    {
        public NativeEmptyStringToVisibilityHiddenConverter() : base(new EmptyStringToVisibilityConverterHidden())
        {
        }
    }
}
