/*
 * Password-style text control deriving from TextControlBase. It stores display, peek, numeric-only
 * and maximum-length settings as dependency properties. Whenever the control itself, rather than
 * an element inside it, receives focus, it hands that focus onward.
 */
using System.Windows;
using System.Windows.Input;

namespace BrabeTia.Desktop.Controls
{
    public class TextItemPassword : TextControlBase
    {
        public static readonly DependencyProperty DisplayValueProperty = DependencyProperty.Register("DisplayValue", typeof(bool), typeof(TextItemPassword), new PropertyMetadata(false));
        public bool DisplayValue { get => (bool)GetValue(DisplayValueProperty); set => SetValue(DisplayValueProperty, value); }

        public static readonly DependencyProperty CanPeekProperty = DependencyProperty.Register("CanPeek", typeof(bool), typeof(TextItemPassword), new PropertyMetadata(false));
        public bool CanPeek { get => (bool)GetValue(CanPeekProperty); set => SetValue(CanPeekProperty, value); }

        public static readonly DependencyProperty IsNumericOnlyProperty = DependencyProperty.Register("IsNumericOnly", typeof(bool), typeof(TextItemPassword), new PropertyMetadata(false));
        public bool IsNumericOnly { get => (bool)GetValue(IsNumericOnlyProperty); set => SetValue(IsNumericOnlyProperty, value); }

        /// <summary>
        /// Registered without metadata, so MaxLength defaults to 0.
        /// </summary>
        public static readonly DependencyProperty MaxLengthProperty = DependencyProperty.Register("MaxLength", typeof(int), typeof(TextItemPassword));
        public int MaxLength { get => (int)GetValue(MaxLengthProperty); set => SetValue(MaxLengthProperty, value); }

        protected override void OnGotFocus(RoutedEventArgs e)
        {
            base.OnGotFocus(e);

            // GotFocus bubbles, so focus landing on an inner element also arrives here with that
            // element as OriginalSource. Those cases are left alone; otherwise focus would keep
            // moving on.
            if (e.OriginalSource != this)
                return;

            // When the control receives the focus, move it to the next input
            TraversalRequest request = new TraversalRequest(FocusNavigationDirection.Next);
            MoveFocus(request);
        }
    }
}
