/*
 * Toggle button with extra dependency properties for validity, text, info, toggle text and an
 * inactive flag. The constructor hooks Checked and Unchecked to RefocusToUpdateVisual. When
 * keyboard focus is within the button, that handler focuses the button, waits about 25 ms, then
 * moves focus to the next element.
 */
using System.Windows;

namespace BrabeTia.Desktop.Controls
{
    public class ToggleButtonItem : System.Windows.Controls.Primitives.ToggleButton
    {
        public static readonly DependencyProperty IsValidProperty = DependencyProperty.Register("IsValid", typeof(bool), typeof(ToggleButtonItem), new PropertyMetadata(false));
        public bool IsValid { get => (bool)GetValue(IsValidProperty); set => SetValue(IsValidProperty, value); }

        public static readonly DependencyProperty TextProperty = DependencyProperty.Register("Text", typeof(string), typeof(ToggleButtonItem), new PropertyMetadata(null));
        public string Text { get => (string)GetValue(TextProperty); set => SetValue(TextProperty, value); }

        public static readonly DependencyProperty InfoProperty = DependencyProperty.Register("Info", typeof(string), typeof(ToggleButtonItem), new PropertyMetadata(null));
        public string Info { get => (string)GetValue(InfoProperty); set => SetValue(InfoProperty, value); }

        public static readonly DependencyProperty ToggleButtonTextProperty = DependencyProperty.Register("ToggleButtonText", typeof(string), typeof(ToggleButtonItem), new PropertyMetadata(null));
        public string ToggleButtonText { get => (string)GetValue(ToggleButtonTextProperty); set => SetValue(ToggleButtonTextProperty, value); }

        public static readonly DependencyProperty IsInactiveProperty = DependencyProperty.Register("IsInactive", typeof(bool), typeof(ToggleButtonItem), new PropertyMetadata(false));
        public bool IsInactive { get => (bool)GetValue(IsInactiveProperty); set => SetValue(IsInactiveProperty, value); }

        async void RefocusToUpdateVisual(object sender, RoutedEventArgs e)
        {
            // If focus is elsewhere, toggling leaves it alone.
            if (!this.IsKeyboardFocusWithin)
                return;

            this.Focus();
            // The wait runs on a pool thread so the UI thread stays free. The continuation of this
            // async void handler returns to the UI thread, where MoveFocus has to run.
            await System.Threading.Tasks.Task.Run(() =>
            {
                System.Threading.Thread.Sleep(25);
            });
            this.MoveFocus(new System.Windows.Input.TraversalRequest(System.Windows.Input.FocusNavigationDirection.Next));
        }

        public ToggleButtonItem()
        {
            // Both directions of toggling trigger the same refocus.
            this.Checked += new RoutedEventHandler(RefocusToUpdateVisual);
            this.Unchecked += new RoutedEventHandler(RefocusToUpdateVisual);
        }
    }
}
