/*
 * Hands a new NotEmptyCollectionToVisibilityHiddenConverter to SomethingToVisibilityConverterBase,
 * which does all conversion itself.
 */
using BrabeTia.MvvmApp.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeNotEmptyCollectionToVisibilityHiddenConverter : SomethingToVisibilityConverterBase
    {
        public NativeNotEmptyCollectionToVisibilityHiddenConverter() : base(new NotEmptyCollectionToVisibilityHiddenConverter())
        {
        }
    }
}
