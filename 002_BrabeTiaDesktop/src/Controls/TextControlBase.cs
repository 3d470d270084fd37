/*
 * A base Control with three string dependency properties, Value, Text and Info, all defaulting to
 * null. When the control itself gets focus, it passes focus on to the next element in tab order.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace BrabeTia.Desktop.Controls
{
    public class TextControlBase : Control
    {
        public static readonly DependencyProperty ValueProperty =
        DependencyProperty.Register("Value", typeof(string), typeof(TextControlBase), new PropertyMetadata(null));

        public static readonly DependencyProperty TextProperty =
        DependencyProperty.Register("Text", typeof(string), typeof(TextControlBase), new PropertyMetadata(null));

        public static readonly DependencyProperty InfoProperty =
        DependencyProperty.Register("Info", typeof(string), typeof(TextControlBase), new PropertyMetadata(null));

        public string Value
        {
            get => (string) GetValue(ValueProperty);
            set => SetValue(ValueProperty, value);
        }

        public string Text
        {
            get => (string) GetValue(TextProperty);
            set => SetValue(TextProperty, value);
        }

        public string Info
        {
            get => (string) GetValue(InfoProperty);
            set => SetValue(InfoProperty, value);
        }

        protected override void OnGotFocus(RoutedEventArgs e)
        {
            base.OnGotFocus(e);
            // When the control itself receives focus, pass it on to the next element
            if (e.OriginalSource == this)
            {
                var request = new TraversalRequest(System.Windows.Input.FocusNavigationDirection.Next);
                MoveFocus(request);
            }
        }
    }
}
