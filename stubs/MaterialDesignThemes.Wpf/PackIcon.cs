// Stand-in for MaterialDesignThemes.Wpf.PackIcon and PackIconKind: an icon of the Material Design
// set drawn in the Foreground brush. The kinds are those the program names; their shapes come from
// the served package Material.Icons (the same icon set, by the same names).
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using Material.Icons;

namespace MaterialDesignThemes.Wpf
{
    public enum PackIconKind
    {
        AlertCircle,
        CheckboxMarkedCircle,
        Close
    }

    public class PackIcon : Control
    {
        public static readonly DependencyProperty KindProperty = DependencyProperty.Register(nameof(Kind), typeof(PackIconKind),
            typeof(PackIcon), new FrameworkPropertyMetadata(default(PackIconKind), FrameworkPropertyMetadataOptions.AffectsRender));

        static PackIcon()
        {
            ForegroundProperty.OverrideMetadata(typeof(PackIcon), new FrameworkPropertyMetadata(SystemColors.ControlTextBrush,
                FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.Inherits));
        }

        public PackIconKind Kind
        {
            get => (PackIconKind)GetValue(KindProperty);
            set => SetValue(KindProperty, value);
        }

        /// <summary>The icon's outline in its 24 x 24 design box.</summary>
        private static Geometry GetGeometry(PackIconKind kind)
        {
            var source = (MaterialIconKind)Enum.Parse(typeof(MaterialIconKind), kind.ToString());
            var geometry = Geometry.Parse("F1 " + MaterialIconDataProvider.GetData(source));
            geometry.Freeze();
            return geometry;
        }

        protected override Size MeasureOverride(Size constraint)
        {
            return new Size(Math.Min(16, constraint.Width), Math.Min(16, constraint.Height));
        }

        protected override void OnRender(DrawingContext drawingContext)
        {
            var size = Math.Min(ActualWidth, ActualHeight);
            if (size <= 0)
                return;
            drawingContext.PushTransform(new TranslateTransform((ActualWidth - size) / 2, (ActualHeight - size) / 2));
            drawingContext.PushTransform(new ScaleTransform(size / 24, size / 24));
            drawingContext.DrawGeometry(Foreground, null, GetGeometry(Kind));
            drawingContext.Pop();
            drawingContext.Pop();
        }
    }
}
