/*
 * A Label with three extra string dependency properties, Header, Text and Info, each defaulting to
 * null and wrapped by plain CLR properties for binding.
 */
using System.Windows;
using System.Windows.Controls;

namespace BrabeTia.Desktop.Controls
{
    public class LabelItem : Label
    {
        public static readonly DependencyProperty HeaderProperty =
        DependencyProperty.Register("Header", typeof(string), typeof(LabelItem), new PropertyMetadata(null));

        public static readonly DependencyProperty TextProperty =
        DependencyProperty.Register("Text", typeof(string), typeof(LabelItem), new PropertyMetadata(null));

        public static readonly DependencyProperty InfoProperty =
        DependencyProperty.Register("Info", typeof(string), typeof(LabelItem), new PropertyMetadata(null));

        /// <summary>
        /// The wrappers only call GetValue and SetValue, so bindings and styles that set the
        /// dependency properties bypass them.
        /// </summary>
        public string Header
        {
            get => (string) GetValue(HeaderProperty);
            set => SetValue(HeaderProperty, value);
        }

        /// <summary>
        /// Text is separate from the inherited Content property; setting one leaves the other
        /// unchanged.
        /// </summary>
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
    }
}
