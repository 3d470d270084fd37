/*
 * Hands a new NullToVisibilityConverter to SomethingToVisibilityConverterBase, which does all
 * conversion.
 */
using BrabeTia.MvvmApp.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeNullToVisibilityConverter : SomethingToVisibilityConverterBase
    {
        public NativeNullToVisibilityConverter() : base(new NullToVisibilityConverter())
        {
        }
    }
}
