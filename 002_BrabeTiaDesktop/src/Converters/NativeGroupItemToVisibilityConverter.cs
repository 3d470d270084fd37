/*
 * Hands a new GroupItemToVisibilityConverter to SomethingToVisibilityConverterBase, which does all
 * conversion.
 */
using BrabeTia.MvvmApp.Converters;

namespace BrabeTia.Desktop.Converters
{
    public class NativeGroupItemToVisibilityConverter : SomethingToVisibilityConverterBase
    {
        public NativeGroupItemToVisibilityConverter() : base(new GroupItemToVisibilityConverter())
        {
        }
    }
}
