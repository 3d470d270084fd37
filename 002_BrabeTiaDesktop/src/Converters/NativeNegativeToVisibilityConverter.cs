/*
 * Hands a new NegativeToVisibilityConverter to SomethingToVisibilityConverterBase, which does all
 * conversion.
 */
using BrabeTia.MvvmApp.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeNegativeToVisibilityConverter : SomethingToVisibilityConverterBase
    {
        public NativeNegativeToVisibilityConverter() : base(new NegativeToVisibilityConverter())
        {
        }
    }
}
