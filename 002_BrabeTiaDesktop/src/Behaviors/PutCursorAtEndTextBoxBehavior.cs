/*
 * Behavior for a TextBox or PasswordBox that, on getting focus, puts the caret at the end when the
 * mouse is over the box and otherwise selects all text. OnAttached casts the associated element to
 * both types, and only the handler for the matching type is subscribed.
 */
using Microsoft.Xaml.Behaviors;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;

namespace BrabeTia.Desktop.Behaviors
{
    internal class PutCursorAtEndTextBoxBehavior : Behavior<UIElement>
    {
        private TextBox _textBox;
        private PasswordBox _passBox;

        protected override void OnAttached()
        {
            base.OnAttached();
            this._textBox = this.AssociatedObject as TextBox;
            this._passBox = this.AssociatedObject as PasswordBox;
            if (this._textBox != null)
            {
                this._textBox.GotFocus += this.TextBoxGotFocus;
            }
            if (this._passBox != null)
            {
                this._passBox.GotFocus += this.PassBoxGotFocus;
            }
        }

        protected override void OnDetaching()
        {
            if (this._textBox != null)
            {
                this._textBox.GotFocus -= this.TextBoxGotFocus;
            }
            if (this._passBox != null)
            {
                this._passBox.GotFocus -= this.PassBoxGotFocus;
            }
            base.OnDetaching();
        }

        private void TextBoxGotFocus(object sender, RoutedEventArgs routedEventArgs)
        {
            // With the pointer over the box, the caret goes after the last character (index 5 for
            // "hello"); otherwise, as with focus from Tab, all text is selected.
            if (this._textBox.IsMouseOver)
            {
                this._textBox.CaretIndex = this._textBox.Text.Length;
            }
            else
            {
                this._textBox.SelectAll();
            }
        }

        private void PassBoxGotFocus(object sender, RoutedEventArgs routedEventArgs)
        {
            if (this._passBox.IsMouseOver)
            {
                // Start at Password.Length with length 0 puts the caret after the last character
                // and selects nothing.
                this.SetSelection(this._passBox, this._passBox.Password.Length, 0);
            }
            else
            {
                this._passBox.SelectAll();
            }
        }

        private void SetSelection(PasswordBox passwordBox, int start, int length)
        {
            // PasswordBox has no public Select(start, length), so its non-public Select method is
            // found by reflection and invoked.
            passwordBox.GetType().GetMethod("Select",
                BindingFlags.Instance | BindingFlags.NonPublic).Invoke(passwordBox, new object[] { start, length });
        }
    }
}
