/*
 * Lets a button-based control such as a CheckBox be toggled with Return and drive an expandable
 * model with the arrow keys. Setting the attached Enabled property on a ButtonBase hooks two
 * handlers. Return is turned into a Space key press raised on the button, and the arrow keys run
 * the model's ExpandCommand and are then swallowed.
 */
using System.Windows;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using BrabeTia.MvvmApp.Models;

namespace BrabeTia.Desktop.Behaviors
{
    /// <summary>
    ///     CheckBoxKeyboardBehavior is an attached behavior to a button-based item (e.g. CheckBox) that toggles it with
    ///     the return key and allows expand and collapse with key navigation.
    /// </summary>
    public class CheckBoxKeyboardBehavior : DependencyObject
    {
        public static readonly DependencyProperty EnabledProperty =
            DependencyProperty.RegisterAttached("Enabled", typeof(bool), typeof(CheckBoxKeyboardBehavior),
                new UIPropertyMetadata(false, EnabledPropertyChangedCallback));

        public static bool GetEnabled(DependencyObject obj)
        {
            return (bool) obj.GetValue(EnabledProperty);
        }

        public static void SetEnabled(DependencyObject obj, bool value)
        {
            obj.SetValue(EnabledProperty, value);
        }

        private static void EnabledPropertyChangedCallback(DependencyObject dependencyObject,
            DependencyPropertyChangedEventArgs dependencyPropertyChangedEventArgs)
        {
            var baseButton = dependencyObject as ButtonBase;
            if (baseButton == null)
            {
                return;
            }

            // Read-only state is read once, from the DataContext present at this moment; a later
            // DataContext change does not update it.
            var isReadOnlyItem = baseButton.DataContext is ICheckableListItem listItem && listItem.IsReadOnly;
            baseButton.PreviewKeyDown += (s, e) =>
            {
                if (e.Key == Key.Return && !isReadOnlyItem)
                {
                    // A ButtonBase treats a Space key press as a click, so raising one here makes
                    // Return act like Space; the original Return is marked handled.
                    var ev = new KeyEventArgs(e.KeyboardDevice, e.InputSource, 0, Key.Space)
                    {
                        RoutedEvent = UIElement.KeyDownEvent, Source = e.Source
                    };
                    e.Handled = true;
                    baseButton.RaiseEvent(ev);
                }

                if (baseButton.DataContext is IExpandingModel expandingModel)
                {
                    // ExpandCommand is run to collapse on Left or Up while expanded, and to expand
                    // on Right or Down while collapsed.
                    if (expandingModel.IsExpanded && (e.Key == Key.Left || e.Key == Key.Up))
                    {
                        expandingModel.ExpandCommand.Execute(null);
                    }
                    else if (!expandingModel.IsExpanded && (e.Key == Key.Right || e.Key == Key.Down))
                    {
                        expandingModel.ExpandCommand.Execute(null);
                    }
                }

                // Key.Left through Key.Down covers the four arrow keys, which are always handled
                // so that focus does not move.
                if (e.Key >= Key.Left && e.Key <= Key.Down)
                {
                    e.Handled = true;
                }
            };

            // if is pressed return on checkbox item, send action space of standard item,
            baseButton.PreviewKeyUp += (s, e) =>
            {
                // The matching Space key-up completes the press that PreviewKeyDown started.
                if (e.Key == Key.Return && !isReadOnlyItem)
                {
                    var ev = new KeyEventArgs(e.KeyboardDevice, e.InputSource, 0, Key.Space)
                    {
                        RoutedEvent = UIElement.KeyUpEvent, Source = e.Source
                    };
                    e.Handled = true;
                    baseButton.RaiseEvent(ev);
                }
            };
        }
    }
}
