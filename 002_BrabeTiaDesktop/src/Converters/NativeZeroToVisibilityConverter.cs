/*
 * Hands a new ZeroToVisibilityConverter to SomethingToVisibilityConverterBase, which does all
 * conversion.
 */
using BrabeTia.MvvmApp.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeZeroToVisibilityConverter : SomethingToVisibilityConverterBase
    {
        public NativeZeroToVisibilityConverter() : base(new ZeroToVisibilityConverter())
        {
        }
    }
}
