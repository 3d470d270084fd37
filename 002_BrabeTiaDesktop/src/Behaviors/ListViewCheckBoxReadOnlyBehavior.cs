/*
 * Makes a button-based control read-only while Enabled is true, in one of two modes. The mode
 * depends on whether the control's DataContext is a MovableCheckableListItemModel at the moment
 * Enabled changes. Plain controls lose hit testing and every key except Tab. Movable items stay
 * hittable, but key and mouse-down events are blocked when they come from an element bound to that
 * model.
 */
using BrabeTia.MvvmApp.Models.ListModels;
using System.Windows;
using System.Windows.Controls.Primitives;
using System.Windows.Input;

namespace BrabeTia.Desktop.Behaviors
{
    public class ListViewCheckBoxReadOnlyBehavior : DependencyObject
    {
        public static readonly DependencyProperty EnabledProperty =
            DependencyProperty.RegisterAttached("Enabled", typeof(bool), typeof(ListViewCheckBoxReadOnlyBehavior),
                new UIPropertyMetadata(false, EnabledPropertyChangedCallback));

        public static bool GetEnabled(DependencyObject obj)
        {
            return (bool)obj.GetValue(EnabledProperty);
        }

        public static void SetEnabled(DependencyObject obj, bool value)
        {
            obj.SetValue(EnabledProperty, value);
        }

        private static bool BlockEventBySource(RoutedEventArgs e)
        {
            // True when the element that raised the event is bound to a
            // MovableCheckableListItemModel; any other or missing source gives false.
            return (e.OriginalSource as FrameworkElement)?.DataContext is MovableCheckableListItemModel;
        }

        private static void EnabledPropertyChangedCallback(DependencyObject dependencyObject,
            DependencyPropertyChangedEventArgs dependencyPropertyChangedEventArgs)
        {
            if (!(dependencyObject is ButtonBase dependentButtonBase))
                return;

            // This is captured once per change, so a DataContext set later does not switch modes.
            bool isMovableCheckBox = dependentButtonBase.DataContext is MovableCheckableListItemModel;

            dependentButtonBase.PreviewKeyDown += (s, e) =>
            {
                if (e.Key != Key.Tab && GetEnabled(dependentButtonBase))
                    e.Handled = !isMovableCheckBox || BlockEventBySource(e);
            };

            dependentButtonBase.PreviewKeyUp += (s, e) =>
            {
                if (e.Key != Key.Tab && GetEnabled(dependentButtonBase))
                    e.Handled = !isMovableCheckBox || BlockEventBySource(e);
            };

            if (isMovableCheckBox)
            {
                dependentButtonBase.Cursor = Cursors.Arrow;
                dependentButtonBase.PreviewMouseDown += (s, e) =>
                {
                    if (GetEnabled(dependentButtonBase))
                        e.Handled = BlockEventBySource(e);
                };
            }
            else
            {
                // Hit testing is the inverse of Enabled, so clearing the value restores mouse
                // input.
                dependentButtonBase.IsHitTestVisible = !(bool)dependencyObject.GetValue(EnabledProperty);
            }
        }
    }
}
