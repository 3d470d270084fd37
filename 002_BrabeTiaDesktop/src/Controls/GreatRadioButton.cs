/*
 * A radio button whose empty overrides stop clicks toggling it and skip raising Checked or
 * unchecking siblings.
 */
using System.Windows;
using System.Windows.Controls;

namespace BrabeTia.Desktop.Controls
{
    public class GreatRadioButton : RadioButton
    {
        protected override void OnChecked(RoutedEventArgs e)
        {
        }

        protected override void OnToggle()
        {
        }
    }
}
