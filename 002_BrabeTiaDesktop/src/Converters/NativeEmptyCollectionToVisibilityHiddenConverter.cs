/*
 * Hands a new EmptyCollectionToVisibilityHiddenConverter to SomethingToVisibilityConverterBase,
 * which does all conversion.
 */
using BrabeTia.MvvmApp.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeEmptyCollectionToVisibilityHiddenConverter : SomethingToVisibilityConverterBase
    {
        public NativeEmptyCollectionToVisibilityHiddenConverter() : base(new EmptyCollectionToVisibilityHiddenConverter())
        {
        }
    }
}
