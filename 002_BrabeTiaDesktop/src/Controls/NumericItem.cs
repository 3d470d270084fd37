/*
 * Extends TextControlBase with a string Sufix dependency property, so it carries Value, Text, Info
 * and Sufix and inherits the focus hand-off.
 */
using System.Windows;
using System.Windows.Controls;

namespace BrabeTia.Desktop.Controls
{
    public class NumericItem : TextControlBase
    {
        public static readonly DependencyProperty SufixProperty =
        DependencyProperty.Register("Sufix", typeof(string), typeof(NumericItem), new PropertyMetadata(null));

        public string Sufix
        {
            get => (string) GetValue(SufixProperty);
            set => SetValue(SufixProperty, value);
        }
    }
}
