/*
 * Makes a Grid read-only while the attached Enabled value is true: the grid stops taking mouse
 * hits, is dimmed to 0.7 opacity, and every key except Tab is swallowed in the tunneling preview
 * phase before it reaches the controls inside. Attaching the value to anything other than a Grid
 * has no effect.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace BrabeTia.Desktop.Behaviors
{
    public class ComboBoxTimeItemModelReadOnlyBehavior : DependencyObject
    {
        public static readonly DependencyProperty EnabledProperty =
            DependencyProperty.RegisterAttached("Enabled", typeof(bool), typeof(ComboBoxTimeItemModelReadOnlyBehavior),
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
            if (!(dependencyObject is Grid namedGrid))
                return;

            // Removing before adding keeps one subscription per grid however often Enabled
            // changes; the same pairing is repeated for key up.
            namedGrid.PreviewKeyDown -= OnPreviewKey;
            namedGrid.PreviewKeyDown += OnPreviewKey;

            namedGrid.PreviewKeyUp -= OnPreviewKey;
            namedGrid.PreviewKeyUp += OnPreviewKey;

            namedGrid.IsHitTestVisible = !(bool)dependencyObject.GetValue(EnabledProperty);
            namedGrid.Cursor = Cursors.Arrow;
            namedGrid.Opacity = GetEnabled(namedGrid) ? 0.7 : 1.0;
        }

        private static void OnPreviewKey(object sender, KeyEventArgs e)
        {
            // The current Enabled value is read at key time, so setting it back to false lets keys
            // through again.
            if (e.Key != Key.Tab && sender is DependencyObject d && GetEnabled(d))
                e.Handled = true;
        }
    }
}
