// Stand-in for the WPF render context of OxyPlot.Wpf: draws what an OxyPlot PlotModel renders
// (lines, polygons, text, images, clipping) into a WPF DrawingContext.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Imaging;

namespace OxyPlot.Wpf
{
    internal class DrawingRenderContext : RenderContextBase
    {
        private const string DefaultFont = "Segoe UI";
        private readonly DrawingContext _context;
        private readonly double _pixelsPerDip;
        private int _clipCount;

        public DrawingRenderContext(DrawingContext context, double pixelsPerDip)
        {
            _context = context;
            _pixelsPerDip = pixelsPerDip;
            RendersToScreen = true;
        }

        public override int ClipCount => _clipCount;

        public override void DrawLine(IList<ScreenPoint> points, OxyColor stroke, double thickness, EdgeRenderingMode edgeRenderingMode,
            double[] dashArray, LineJoin lineJoin)
        {
            var pen = CreatePen(stroke, thickness, dashArray, lineJoin);
            if (pen != null && points.Count > 1)
                _context.DrawGeometry(null, pen, CreateGeometry(points, false));
        }

        public override void DrawPolygon(IList<ScreenPoint> points, OxyColor fill, OxyColor stroke, double thickness,
            EdgeRenderingMode edgeRenderingMode, double[] dashArray, LineJoin lineJoin)
        {
            var brush = CreateBrush(fill);
            var pen = CreatePen(stroke, thickness, dashArray, lineJoin);
            if ((brush != null || pen != null) && points.Count > 1)
                _context.DrawGeometry(brush, pen, CreateGeometry(points, true));
        }

        public override void DrawText(ScreenPoint p, string text, OxyColor fill, string fontFamily, double fontSize, double fontWeight,
            double rotation, HorizontalAlignment halign, VerticalAlignment valign, OxySize? maxSize)
        {
            if (string.IsNullOrEmpty(text) || fill.IsInvisible())
                return;
            var formatted = Format(text, fontFamily, fontSize, fontWeight);
            formatted.SetForegroundBrush(CreateBrush(fill));
            if (maxSize.HasValue)
            {
                formatted.MaxTextWidth = Math.Max(1, maxSize.Value.Width);
                formatted.MaxTextHeight = Math.Max(1, maxSize.Value.Height);
                formatted.Trimming = TextTrimming.CharacterEllipsis;
            }
            var dx = halign == HorizontalAlignment.Center ? -formatted.Width / 2 : halign == HorizontalAlignment.Right ? -formatted.Width : 0;
            var dy = valign == VerticalAlignment.Middle ? -formatted.Height / 2 : valign == VerticalAlignment.Bottom ? -formatted.Height : 0;
            _context.PushTransform(new TranslateTransform(p.X, p.Y));
            if (Math.Abs(rotation) > double.Epsilon)
                _context.PushTransform(new RotateTransform(rotation));
            _context.DrawText(formatted, new Point(dx, dy));
            if (Math.Abs(rotation) > double.Epsilon)
                _context.Pop();
            _context.Pop();
        }

        public override OxySize MeasureText(string text, string fontFamily, double fontSize, double fontWeight)
        {
            if (string.IsNullOrEmpty(text))
                return OxySize.Empty;
            var formatted = Format(text, fontFamily, fontSize, fontWeight);
            return new OxySize(formatted.Width, formatted.Height);
        }

        public override void DrawImage(OxyImage source, double srcX, double srcY, double srcWidth, double srcHeight, double destX,
            double destY, double destWidth, double destHeight, double opacity, bool interpolate)
        {
            if (destWidth <= 0 || destHeight <= 0 || srcWidth <= 0 || srcHeight <= 0)
                return;
            var bitmap = new BitmapImage();
            bitmap.BeginInit();
            bitmap.CacheOption = BitmapCacheOption.OnLoad;
            bitmap.StreamSource = new MemoryStream(source.GetData());
            bitmap.EndInit();
            ImageSource image = bitmap;
            if (srcX > 0 || srcY > 0 || srcWidth < bitmap.PixelWidth || srcHeight < bitmap.PixelHeight)
                image = new CroppedBitmap(bitmap, new Int32Rect((int)srcX, (int)srcY, (int)srcWidth, (int)srcHeight));
            _context.PushOpacity(opacity);
            _context.DrawImage(image, new Rect(destX, destY, destWidth, destHeight));
            _context.Pop();
        }

        public override void PushClip(OxyRect clippingRectangle)
        {
            _context.PushClip(new RectangleGeometry(new Rect(clippingRectangle.Left, clippingRectangle.Top,
                clippingRectangle.Width, clippingRectangle.Height)));
            _clipCount++;
        }

        public override void PopClip()
        {
            if (_clipCount == 0)
                throw new InvalidOperationException("No clipping rectangle to pop.");
            _context.Pop();
            _clipCount--;
        }

        private FormattedText Format(string text, string fontFamily, double fontSize, double fontWeight)
        {
            var weight = fontWeight > 0 ? FontWeight.FromOpenTypeWeight((int)Math.Min(999, fontWeight)) : System.Windows.FontWeights.Normal;
            var typeface = new Typeface(new FontFamily(fontFamily ?? DefaultFont), FontStyles.Normal, weight, FontStretches.Normal);
            return new FormattedText(text, CultureInfo.CurrentCulture, FlowDirection.LeftToRight, typeface,
                fontSize > 0 ? fontSize : 12, Brushes.Black, _pixelsPerDip);
        }

        private static Brush CreateBrush(OxyColor color)
        {
            if (color.IsInvisible())
                return null;
            var brush = new SolidColorBrush(Color.FromArgb(color.A, color.R, color.G, color.B));
            brush.Freeze();
            return brush;
        }

        private static Pen CreatePen(OxyColor stroke, double thickness, double[] dashArray, LineJoin lineJoin)
        {
            var brush = CreateBrush(stroke);
            if (brush == null || thickness <= 0)
                return null;
            var pen = new Pen(brush, thickness)
            {
                LineJoin = lineJoin == LineJoin.Round ? PenLineJoin.Round : lineJoin == LineJoin.Bevel ? PenLineJoin.Bevel : PenLineJoin.Miter
            };
            if (dashArray != null && dashArray.Length > 0)
            {
                // OxyPlot gives dash lengths in pixels, WPF in multiples of the thickness.
                var dashes = new DoubleCollection();
                foreach (var dash in dashArray)
                    dashes.Add(dash / thickness);
                pen.DashStyle = new DashStyle(dashes, 0);
            }
            pen.Freeze();
            return pen;
        }

        private static StreamGeometry CreateGeometry(IList<ScreenPoint> points, bool closed)
        {
            var geometry = new StreamGeometry();
            using (var context = geometry.Open())
            {
                context.BeginFigure(new Point(points[0].X, points[0].Y), closed, closed);
                for (var i = 1; i < points.Count; i++)
                    context.LineTo(new Point(points[i].X, points[i].Y), true, true);
            }
            geometry.Freeze();
            return geometry;
        }
    }
}
