/*
 * Maps MvvmCross MvxVisibility values one-to-one onto WPF Visibility and returns the result boxed.
 */
using MvvmCross.UI;
using System.Windows;

namespace BrabeTia.Desktop.Converters
{
    public class WpfVisibility : IMvxNativeVisibility
    {
        public object ToNative(MvxVisibility visibility)
        {
            // Any value outside the three cases keeps this Collapsed default.
            Visibility answer = Visibility.Collapsed;
            switch (visibility)
            {
                case MvxVisibility.Collapsed: answer = Visibility.Collapsed; break;
                case MvxVisibility.Hidden: answer = Visibility.Hidden; break;
                case MvxVisibility.Visible: answer = Visibility.Visible; break;
            }
            return answer;
        }
    }
}
