/*
 * A control that shows a vector image chosen by name from the shared SvgImageFactory.SvgImages
 * dictionary. Setting ImageName resolves a key, clones the stored model and publishes the model's
 * ActualImage through Image. The class registers its own Foreground dependency property, separate
 * from Control.Foreground. Foreground and Stroke changes push brushes into the current model, and
 * Foreground is also copied into both brushes whenever a new image loads. ImageModel and
 * CurrentImageKey are plain properties that the name callback keeps in step.
 */
using VALNOTEC.Config.Two.Desktop.Models;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using BrabeTia.Desktop.Utils;

namespace BrabeTia.Desktop.Controls
{
    /// <summary>
    /// This class represents the SVG image
    /// </summary>
    public class SvgImage : Control
    {
        public static readonly DependencyProperty ImageNameProperty = DependencyProperty.Register("ImageName", typeof(string), typeof(SvgImage), new PropertyMetadata(null, ImageNameChangedCallback));
        public static readonly DependencyProperty ForegroundProperty = DependencyProperty.Register("Foreground", typeof(Brush), typeof(SvgImage), new PropertyMetadata(null, ForegroundChangedCallback));
        public static readonly DependencyProperty StrokeProperty = DependencyProperty.Register("Stroke", typeof(Brush), typeof(SvgImage), new PropertyMetadata(null, StrokeChangedCallback));
        public static readonly DependencyProperty ImageProperty = DependencyProperty.Register("Image", typeof(DrawingImage), typeof(SvgImage), new PropertyMetadata(null));

        /// <summary>
        /// The fallback key used for a null name and for names that resolve to nothing.
        /// </summary>
        private static readonly string EmptyKey = "SVG_NoneImage";

        /// <summary>
        /// Gets or sets the name of the image
        /// </summary>
        public string ImageName
        {
            get => (string)GetValue(ImageNameProperty);
            set => SetValue(ImageNameProperty, value);
        }

        /// <summary>
        /// Gets or sets the foreground brush for the image
        /// </summary>
        public Brush Foreground
        {
            get => (Brush)GetValue(ForegroundProperty);
            set => SetValue(ForegroundProperty, value);
        }

        /// <summary>
        /// Gets or sets the stroke brush for the image
        /// </summary>
        public Brush Stroke
        {
            get => (Brush)GetValue(StrokeProperty);
            set => SetValue(StrokeProperty, value);
        }

        /// <summary>
        /// Gets or sets the image
        /// </summary>
        public DrawingImage Image
        {
            get => (DrawingImage)GetValue(ImageProperty);
            set => SetValue(ImageProperty, value);
        }

        /// <summary>
        /// Gets or sets the imageModel
        /// </summary>
        public SvgImageModel ImageModel { get; set; }

        /// <summary>
        /// Gets or sets current image key
        /// </summary>
        public string CurrentImageKey { get; set; }

        private static void ImageNameChangedCallback(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (!(d is SvgImage svgImage))
            {
                return;
            }

            var key = EmptyKey;
            // Anything that is not a string, including null, starts the lookup at EmptyKey.
            if (e.NewValue is string name)
            {
                key = name;
            }

            // Lookup order for a name such as Arrow: Arrow, then SVG_Arrow, then EmptyKey. If none
            // of these is found, the method returns and the old image stays.
            if (!SvgImageFactory.SvgImages.ContainsKey(key))
            {
                key = "SVG_" + key;
                if (!SvgImageFactory.SvgImages.ContainsKey(key))
                {
                    key = EmptyKey;

                    if (!SvgImageFactory.SvgImages.ContainsKey(key))
                    {
                        return;
                    }
                }
            }

            // An unchanged key, compared ignoring case, keeps the current model and its brushes.
            if (string.Equals(svgImage.CurrentImageKey, key, System.StringComparison.OrdinalIgnoreCase))
            {
                return;
            }

            svgImage.CurrentImageKey = key;
            // Brushes are applied to the clone, not to the dictionary entry.
            svgImage.ImageModel = SvgImageFactory.SvgImages[key].Clone();

            if (svgImage.Foreground != null)
            {
                // A set Foreground overrides both of the model's brushes on load; Stroke is not
                // reapplied here.
                svgImage.ImageModel.Foreground = svgImage.Foreground;
                svgImage.ImageModel.Stroke = svgImage.Foreground;
            }

            svgImage.Image = svgImage.ImageModel.ActualImage;
        }

        private static void ForegroundChangedCallback(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (!(d is SvgImage svgImage))
            {
                return;
            }

            // Changes made before an image has loaded, or to a non-Brush value such as null, leave
            // the model untouched.
            if ((e.NewValue is Brush) && (svgImage.ImageModel != null))
            {
                svgImage.ImageModel.Foreground = e.NewValue as Brush;
            }
        }

        private static void StrokeChangedCallback(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (!(d is SvgImage svgImage))
            {
                return;
            }

            if ((e.NewValue is Brush) && (svgImage.ImageModel != null))
            {
                svgImage.ImageModel.Stroke = e.NewValue as Brush;
            }
        }
    }
}
