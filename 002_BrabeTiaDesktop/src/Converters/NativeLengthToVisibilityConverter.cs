/*
 * Hands a new LengthToVisibilityConverter to SomethingToVisibilityConverterBase, which does all
 * conversion.
 */
using BrabeTia.MvvmApp.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeLengthToVisibilityConverter : SomethingToVisibilityConverterBase
    {
        public NativeLengthToVisibilityConverter() : base(new LengthToVisibilityConverter())
        {
        }
    }
}
