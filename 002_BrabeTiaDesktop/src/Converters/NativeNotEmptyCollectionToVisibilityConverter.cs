/*
 * Hands a new NotEmptyCollectionToVisibilityConverter to SomethingToVisibilityConverterBase, which
 * does all conversion.
 */
using BrabeTia.MvvmApp.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeNotEmptyCollectionToVisibilityConverter : SomethingToVisibilityConverterBase
    {
        public NativeNotEmptyCollectionToVisibilityConverter() : base(new NotEmptyCollectionToVisibilityConverter())
        {
        }
    }
}
