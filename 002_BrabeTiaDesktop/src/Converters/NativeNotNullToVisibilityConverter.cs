/*
 * Hands a new NotNullToVisibilityConverter to SomethingToVisibilityConverterBase, which does all
 * conversion.
 */
using BrabeTia.MvvmApp.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeNotNullToVisibilityConverter : SomethingToVisibilityConverterBase
    {
        public NativeNotNullToVisibilityConverter() : base(new NotNullToVisibilityConverter())
        {
        }
    }
}
