/*
 * Replaces a button's normal left-click handling with a press-then-release sequence that ends in
 * BehaviorHelper.ActivateButton. The press is marked handled, so the button itself never sees it.
 * The release activates the button only if such a press was recorded.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace BrabeTia.Desktop.Behaviors
{
    public class HeaderButtonFocusBehavior : DependencyObject
    {
        public static readonly DependencyProperty EnabledProperty =
            DependencyProperty.RegisterAttached("Enabled", typeof(bool), typeof(HeaderButtonFocusBehavior),
                new UIPropertyMetadata(false, EnabledPropertyChangedCallback));

        /// <summary>
        /// Shared by every button using this behavior: it is set by a left press and read and
        /// cleared by the next mouse release on any of them.
        /// </summary>
        private static bool handledMouse = false;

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
            if (!(dependencyObject is Button btn))
                return;

            btn.PreviewMouseUp += (s, e) =>
            {
                if (handledMouse)
                    BehaviorHelper.ActivateButton(btn);

                handledMouse = false;
            };

            btn.PreviewMouseDown += (s, e) =>
            {
                // Other mouse buttons, or a left-button event where the left button is not down,
                // pass through unhandled and leave the flag as it is.
                if (e.ChangedButton != MouseButton.Left || e.LeftButton != MouseButtonState.Pressed)
                    return;

                handledMouse = true;
                e.Handled = true;
            };
        }
    }
}
