/*
 * A TextBlock with an extra string Header dependency property, defaulting to null and independent
 * of the inherited Text property.
 */
using System.Windows;
using System.Windows.Controls;

namespace BrabeTia.Desktop.Controls
{
    public class LabelItemBlock : TextBlock
    {
        public static readonly DependencyProperty HeaderProperty = DependencyProperty.Register("Header", typeof(string), typeof(LabelItemBlock), new PropertyMetadata(null));

        public string Header
        {
            get => (string) GetValue(HeaderProperty);
            set => SetValue(HeaderProperty, value);
        }
    }
}
