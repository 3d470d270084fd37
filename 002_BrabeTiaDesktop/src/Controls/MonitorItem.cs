/*
 * ContentControl with dependency properties for a display number, an item background brush, an
 * icon height and an image resource name. It has no logic of its own; the values are there for
 * styles, templates and bindings.
 */
using System.Windows;
using System.Windows.Media;

namespace BrabeTia.Desktop.Controls
{
    public class MonitorItem : System.Windows.Controls.ContentControl
    {
        public static readonly DependencyProperty DisplayNumberProperty = DependencyProperty.Register("DisplayNumber", typeof(string), typeof(MonitorItem), new PropertyMetadata(null));
        public string DisplayNumber { get => (string)GetValue(DisplayNumberProperty); set => SetValue(DisplayNumberProperty, value); }

        public static readonly DependencyProperty ItemBackgroundProperty = DependencyProperty.Register("ItemBackground", typeof(Brush), typeof(MonitorItem), new PropertyMetadata(null));
        public Brush ItemBackground { get => (Brush)GetValue(ItemBackgroundProperty); set => SetValue(ItemBackgroundProperty, value); }

        /// <summary>
        /// The default is written as 36.0 because the property is a double; an int literal would
        /// fail registration with a type mismatch.
        /// </summary>
        public static readonly DependencyProperty IconHeightProperty = DependencyProperty.Register("IconHeight", typeof(double), typeof(MonitorItem), new PropertyMetadata(36.0));
        public double IconHeight { get => (double)GetValue(IconHeightProperty); set => SetValue(IconHeightProperty, value); }

        public static readonly DependencyProperty ImageResourceNameProperty = DependencyProperty.Register("ImageResourceName", typeof(string), typeof(MonitorItem), new PropertyMetadata(null));
        public string ImageResourceName { get => (string)GetValue(ImageResourceNameProperty); set => SetValue(ImageResourceNameProperty, value); }
    }
}
