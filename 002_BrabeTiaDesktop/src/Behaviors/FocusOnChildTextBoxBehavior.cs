/*
 * Lets a left click anywhere on a container move focus to the editable control inside it. On
 * button release the container's visual children are searched in a fixed order: TextBox, then
 * PasswordBox, then ComboBox. The first visible one found gets the action, and the later types are
 * tried only when the earlier searches find nothing visible.
 */
using System.Windows;
using System.Windows.Controls;

namespace BrabeTia.Desktop.Behaviors
{
    public class FocusOnChildTextBoxBehavior : DependencyObject
    {
        public static readonly DependencyProperty EnabledProperty =
            DependencyProperty.RegisterAttached("Enabled", typeof(bool), typeof(FocusOnChildTextBoxBehavior),
                new UIPropertyMetadata(false, EnabledPropertyChangedCallback));

        public static bool GetEnabled(DependencyObject obj)
        {
            return (bool)obj.GetValue(EnabledProperty);
        }

        public static void SetEnabled(DependencyObject obj, bool value)
        {
            obj.SetValue(EnabledProperty, value);
        }

        private static void EnabledPropertyChangedCallback(DependencyObject dependencyObject,
            DependencyPropertyChangedEventArgs dependencyPropertyChangedEventArgs)
        {
            if (!(dependencyObject is FrameworkElement container))
                return;

            container.MouseLeftButtonUp += (s, e) =>
            {
                // Text and password fields get focus with their whole content selected, so typing
                // replaces it.
                if (BehaviorHelper.VisualDownwardSearch<TextBox>(container) is TextBox textBox && textBox.IsVisible)
                {
                    textBox.Focus();
                    textBox.SelectAll();
                    return;
                }

                if (BehaviorHelper.VisualDownwardSearch<PasswordBox>(container) is PasswordBox passwordBox && passwordBox.IsVisible)
                {
                    passwordBox.Focus();
                    passwordBox.SelectAll();
                    return;
                }

                if (BehaviorHelper.VisualDownwardSearch<ComboBox>(container) is ComboBox comboBox && comboBox.IsVisible)
                {
                    // A disabled ComboBox is left untouched, and no other control is tried.
                    if (!comboBox.IsEnabled)
                        return;

                    // A click while the ComboBox already has focus closes the drop-down; otherwise
                    // the click focuses it and opens the list, so repeated clicks toggle it.
                    if (comboBox.IsFocused)
                    {
                        comboBox.IsDropDownOpen = false;
                        return;
                    }

                    comboBox.Focus();
                    comboBox.IsDropDownOpen = true;
                }
            };
        }
    }
}
