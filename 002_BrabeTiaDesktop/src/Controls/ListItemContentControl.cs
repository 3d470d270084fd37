/*
 * A ContentControl that holds image layout settings and a label brush as dependency properties:
 * height, width, padding, image name and LabelColor. Their defaults are 44 by 44, zero padding,
 * the name NoneImage and a transparent brush. No code here reads these values; they only hold what
 * XAML or bindings set. The constructor turns on layout rounding and takes the control out of
 * focus and the tab order.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;

namespace BrabeTia.Desktop.Controls
{
    public class ListItemContentControl : ContentControl
    {
        /// <summary>
        /// These constants feed the property metadata below, so changing one changes the default
        /// for every instance that doesn't set the value.
        /// </summary>
        private const double ImageHeightDefault = 44.0;
        private const double ImageWidthDefault = 44.0;
        private const string ImageNameDefault = "NoneImage";

        /// <summary>
        /// Thickness is a struct, so each read of this default gets its own copy.
        /// </summary>
        private static readonly Thickness ImagePaddingDefault = new Thickness(0);

        public static readonly DependencyProperty ImageHeightProperty =
        DependencyProperty.Register("ImageHeight", typeof(double), typeof(ListItemContentControl), new PropertyMetadata(ImageHeightDefault));

        public static readonly DependencyProperty ImageWidthProperty =
        DependencyProperty.Register("ImageWidth", typeof(double), typeof(ListItemContentControl), new PropertyMetadata(ImageWidthDefault));

        public static readonly DependencyProperty ImagePaddingProperty =
        DependencyProperty.Register("ImagePadding", typeof(Thickness), typeof(ListItemContentControl), new PropertyMetadata(ImagePaddingDefault));

        /// <summary>
        /// If this value is handed to SvgImage.ImageName, that control looks it up first as
        /// NoneImage and then as SVG_NoneImage.
        /// </summary>
        public static readonly DependencyProperty ImageNameProperty =
        DependencyProperty.Register("ImageName", typeof(string), typeof(ListItemContentControl), new PropertyMetadata(ImageNameDefault));

        /// <summary>
        /// Brushes.Transparent is a frozen shared brush, so one instance can serve as the default
        /// for all controls.
        /// </summary>
        public static readonly DependencyProperty LabelColorProperty =
            DependencyProperty.Register("LabelColor", typeof(Brush), typeof(ListItemContentControl),
                new PropertyMetadata(Brushes.Transparent));

        /// <summary>
        /// Gets or sets the image height inside the item grid
        /// </summary>
        public double ImageHeight
        {
            get => (double)GetValue(ImageHeightProperty);
            set => SetValue(ImageHeightProperty, value);
        }

        /// <summary>
        /// Gets or sets the image width inside the item grid
        /// </summary>
        public double ImageWidth
        {
            get => (double)GetValue(ImageWidthProperty);
            set => SetValue(ImageWidthProperty, value);
        }

        /// <summary>
        /// Gets or sets the padding for the image inside the item
        /// </summary>
        public Thickness ImagePadding
        {
            get => (Thickness)GetValue(ImagePaddingProperty);
            set => SetValue(ImagePaddingProperty, value);
        }

        /// <summary>
        /// Gets or sets the name of the image
        /// </summary>
        public string ImageName
        {
            get => (string)GetValue(ImageNameProperty);
            set => SetValue(ImageNameProperty, value);
        }

        public Brush LabelColor
        {
            get => (Brush) GetValue(LabelColorProperty);
            set => SetValue(LabelColorProperty, value);
        }

        public ListItemContentControl()
        {
            // Layout rounding snaps sizes and positions to whole pixels, which keeps the 44-unit
            // image edges sharp.
            UseLayoutRounding = true;
            Focusable = false;
            // Together with Focusable set to false, this makes Tab skip the control.
            KeyboardNavigation.SetIsTabStop(this, false);
        }
    }
}
