/*
 * Changes how a ComboBox reacts to the keyboard and the mouse wheel when the attached Enabled
 * property is set. When the list opens, the drop-down is sized to a fixed number of rows and its
 * popup is shifted according to the widest item. While the list is closed, the arrow keys and the
 * wheel are kept from acting on the ComboBox, and the wheel is passed on to the enclosing
 * ListViewItem. Space or Return opens the list; while it is open, Tab moves the selection and
 * Space or Return commits it. The item selected at opening is kept in one static field shared by
 * all combo boxes.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Threading;
using BrabeTia.MvvmApp.Models.ListModels;

namespace BrabeTia.Desktop.Behaviors
{
    /// <summary>
    ///     ComboBoxKeyboardBehavior is an attached behavior to ComboBox that allows open and close the list,
    ///     default is, that keyboard work only when list is expand.
    /// </summary>
    public class ComboBoxKeyboardBehavior : DependencyObject
    {
        public static readonly DependencyProperty EnabledProperty =
            DependencyProperty.RegisterAttached("Enabled", typeof(bool), typeof(ComboBoxKeyboardBehavior),
                new UIPropertyMetadata(false, EnabledPropertyChangedCallback));

        /// <summary>
        /// Drop-down height limit, counted in rows.
        /// </summary>
        private static readonly int MaxDropDownItems = 8;

        private static object _previousValue;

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
            var comboBox = dependencyObject as ComboBox;
            if (comboBox == null)
            {
                return;
            }

            // for resizing popup after open list
            comboBox.DropDownOpened += async (s, e) =>
            {
                // Sizing is posted to the dispatcher so it runs after the item containers exist;
                // containers that are not generated yet come back as null and are skipped.
                await comboBox.Dispatcher.BeginInvoke(DispatcherPriority.Normal,
                    new Action(() =>
                    {
                        // save current value before changes this
                        _previousValue = comboBox.SelectedItem;

                        if (comboBox.ItemContainerGenerator.ContainerFromIndex(0) is UIElement elem)
                        {
                            if (elem.RenderSize.Height > 0)
                            {
                                // For example, rows 24 high give a maximum drop-down height of
                                // 192.
                                comboBox.MaxDropDownHeight = elem.RenderSize.Height * MaxDropDownItems;
                            }
                        }

                        // Widest desired width among the generated containers, or 0 when there are
                        // none.
                        double maxWidth = 0;
                        for (var i = 0; i < comboBox.Items.Count; i++)
                        {
                            var cic = comboBox.ItemContainerGenerator.ContainerFromIndex(i);
                            if (cic is UIElement uiElem)
                            {
                                var itemSize = uiElem.DesiredSize;
                                if (itemSize.Width > maxWidth)
                                {
                                    maxWidth = itemSize.Width;
                                }
                            }
                        }

                        var uiParent = comboBox.VisualDownwardSearch<Popup>(false);
                        // The popup is moved by the smaller of the two offsets; for example,
                        // ActualWidth 300 and maxWidth 200 give 135 and 117, so 117 is used.
                        var a = comboBox.ActualWidth - 165;
                        var b = comboBox.ActualWidth - (maxWidth - 17);
                        uiParent.HorizontalOffset = Math.Min(a, b);
                    }));
            };

            // set basic keyboard commands: next, prev, enter and space
            comboBox.PreviewKeyDown += (s, e) =>
            {
                // prevent scroll on view in ComboBox item
                if (e.Key == Key.Down || e.Key == Key.Up || e.Key == Key.Left || e.Key == Key.Right)
                {
                    // With the list closed, arrow keys are swallowed so they neither change the
                    // selection nor scroll.
                    if (!comboBox.IsDropDownOpen)
                    {
                        e.Handled = true;
                    }
                }

                if (e.Key == Key.Tab && comboBox.IsDropDownOpen)
                {
                    // Tab and Shift+Tab are turned into Down and Up key presses, so they move
                    // through the open list instead of leaving the control.
                    var ev = new KeyEventArgs(e.KeyboardDevice, e.InputSource, e.Timestamp,
                        Keyboard.Modifiers == ModifierKeys.Shift ? Key.Up : Key.Down)
                    {
                        RoutedEvent = UIElement.KeyDownEvent, Source = e.Source
                    };
                    e.Handled = true;
                    comboBox.RaiseEvent(ev);
                }

                // open Dropdown List 
                if ((e.Key == Key.Space || e.Key == Key.Return))
                {
                    if (!comboBox.IsDropDownOpen)
                    {
                        comboBox.IsDropDownOpen = true;
                        e.Handled = true;
                    }
                    else
                    {
                        // With the list open, Space is turned into Return, so both keys commit the
                        // highlighted item.
                        var ev = new KeyEventArgs(e.KeyboardDevice, e.InputSource, e.Timestamp, Key.Return)
                        {
                            RoutedEvent = UIElement.KeyDownEvent, Source = e.Source
                        };
                        e.Handled = true;
                        comboBox.RaiseEvent(ev);

                        // if had action which is received on selection change, call it, because combox dont alert selection change
                        if (object.Equals(comboBox.SelectedItem, _previousValue))
                        {
                            // This is reached only when the committed item equals the one saved at
                            // opening; object.Equals treats two nulls as equal, so a list with no
                            // selection also gets here.
                            if (comboBox.DataContext is ListItemModel context)
                            {
                                context.ChangeStateAction?.Invoke();
                            }
                        }
                    }
                }
            };
            comboBox.PreviewMouseWheel += (s, e) =>
            {
                // While the list is closed, the wheel is handled here so the ComboBox does not act
                // on it; when it starts on a Border, it is raised again as a new event on the
                // ListViewItem that contains the control.
                if (!comboBox.IsDropDownOpen)
                {
                    e.Handled = true;

                    // Thats wrong way, but works
                    if (e.OriginalSource is Border source)
                    {
                        var parent = source.VisualParentSearch<ListViewItem>();
                        var ev = new MouseWheelEventArgs(e.MouseDevice, e.Timestamp, e.Delta)
                        {
                            RoutedEvent = UIElement.MouseWheelEvent, Source = source
                        };
                        // parent is null when the ComboBox is not inside a ListViewItem, and the
                        // event is then not passed on.
                        parent?.RaiseEvent(ev);
                    }
                }
            };
        }
    }
}
