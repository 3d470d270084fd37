/*
 * Hands a new EmptyCollectionToVisibilityConverter to SomethingToVisibilityConverterBase, which
 * does all conversion.
 */
using BrabeTia.MvvmApp.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeEmptyCollectionToVisibilityConverter : SomethingToVisibilityConverterBase
    {
        public NativeEmptyCollectionToVisibilityConverter() : base(new EmptyCollectionToVisibilityConverter())
        {
        }
    }
}
