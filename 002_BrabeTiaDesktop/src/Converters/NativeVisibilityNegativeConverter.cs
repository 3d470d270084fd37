/*
 * Hands a new VisibilityNegativeConverter to SomethingToVisibilityConverterBase, which does all
 * conversion.
 */
using BrabeTia.MvvmApp.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeVisibilityNegativeConverter : SomethingToVisibilityConverterBase
    {
        public NativeVisibilityNegativeConverter() : base(new VisibilityNegativeConverter())
        {
        }
    }
}
