/*
 * Attached property that, when set on a Grid, moves keyboard focus on load to the first text box
 * or password box inside it. Boxes are collected with indexes from a visual search and ordered by
 * index. A box is kept only if it has no templated parent or its templated parent is a
 * TextControlBase. If no box matches, the Grid itself gets focus.
 */
using BrabeTia.Desktop.Controls;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace BrabeTia.Desktop.Behaviors
{
    public class ModalWindowKeyboardBehavior : DependencyObject
    {
        public static readonly DependencyProperty EnabledProperty =
            DependencyProperty.RegisterAttached(
            "Enabled", typeof(bool),
            typeof(ModalWindowKeyboardBehavior),
            new UIPropertyMetadata(false, EnabledPropertyChangedCallback));

        public static bool GetEnabled(DependencyObject obj)
        {
            return (bool)obj.GetValue(EnabledProperty);
        }

        public static void SetEnabled(DependencyObject obj, bool value)
        {
            obj.SetValue(EnabledProperty, value);
        }

        private static void EnabledPropertyChangedCallback(DependencyObject dependencyObject, DependencyPropertyChangedEventArgs dependencyPropertyChangedEventArgs)
        {
            // Only Grids are handled; the handlers are attached whenever the value changes, true
            // or false.
            if (!(dependencyObject is Grid window))
            {
                return;
            }

            window.Loaded += (s, e) =>
            {
                var passwordBoxes = window.VisualChildrenSearchIndexed<PasswordBox>();
                var textboxes = window.VisualChildrenSearchIndexed<TextBox>();
                List<BehaviorHelper.IndexedFrameworkElement> elements = new List<BehaviorHelper.IndexedFrameworkElement>();
                elements.AddRange(passwordBoxes);
                elements.AddRange(textboxes);
                // Ordering by Index interleaves both kinds of box, so a PasswordBox at index 2
                // comes before a TextBox at index 5.
                elements = elements.OrderBy(el => el.Index).Where(el => el.Element.TemplatedParent is TextControlBase || el.Element.TemplatedParent == null).ToList();
                if (elements.Count > 0)
                {
                    FrameworkElement fe = elements.First().Element;
                    // Records fe as the Grid's FocusedElement and also gives it keyboard focus.
                    FocusManager.SetFocusedElement(window, fe);
                    System.Windows.Input.Keyboard.Focus(fe);
                }
                else
                {
                    // Keyboard focus lands on the Grid only if the Grid is Focusable.
                    window.Focus();
                    System.Windows.Input.Keyboard.Focus(window);
                }
            };

            window.PreviewKeyDown += (s, e) =>
            {
                switch (e.Key)
                {
                    case Key.Return:
                        break;
                    default:
                        break;
                }
            };
        }
    }
}
