// Stand-in for SharpVectors.Converters.FileSvgReader: reads SVG (from a file or a TextReader) into a
// WPF DrawingGroup. The root group holds one group for the <svg> element, and every <g> becomes a
// nested group; shapes (path, rect, circle, ellipse, line, polyline, polygon, text) become
// GeometryDrawings with the fill as Brush and the stroke as Pen. Presentation attributes and
// style="..." are inherited from the groups; transforms and the viewBox are applied. Gradients
// and patterns are not read (such a paint is an error).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Markup;
using System.Windows.Media;
using System.Xml;
using System.Xml.Linq;
using SharpVectors.Renderers.Wpf;

namespace SharpVectors.Converters
{
    public sealed class FileSvgReader : IDisposable
    {
        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        private readonly WpfDrawingSettings _settings;
        private readonly bool _saveXaml;

        /// <param name="saveXaml">When true, Read(path) also writes the drawing as XAML beside the file.</param>
        public FileSvgReader(WpfDrawingSettings settings, bool saveXaml)
        {
            _settings = settings ?? new WpfDrawingSettings();
            _saveXaml = saveXaml;
        }

        public DrawingGroup Read(string svgFileName)
        {
            DrawingGroup drawing;
            using (var reader = File.OpenText(svgFileName))
                drawing = Read(reader);
            if (_saveXaml)
                File.WriteAllText(Path.ChangeExtension(svgFileName, ".xaml"), XamlWriter.Save(drawing));
            return drawing;
        }

        public DrawingGroup Read(TextReader textReader)
        {
            XElement svg;
            // Files often name the SVG DTD; it is not fetched.
            using (var xml = XmlReader.Create(textReader, new XmlReaderSettings { DtdProcessing = DtdProcessing.Ignore, XmlResolver = null }))
                svg = XDocument.Load(xml).Root;
            if (svg == null || svg.Name.LocalName != "svg")
                throw new FormatException("The document has no <svg> root.");
            var root = new DrawingGroup();
            root.Children.Add(ReadGroup(svg, new Dictionary<string, string>()));
            return root;
        }

        public void Dispose()
        {
        }

        private DrawingGroup ReadGroup(XElement element, Dictionary<string, string> inherited)
        {
            var style = Style(element, inherited);
            var group = new DrawingGroup();
            var transform = element.Name.LocalName == "svg" ? ViewBox(element) : ParseTransform(Attr(element, "transform"));
            if (transform != null)
                group.Transform = transform;
            if (style.TryGetValue("opacity", out var opacity))
                group.Opacity = Num(opacity);
            foreach (var child in element.Elements())
            {
                switch (child.Name.LocalName)
                {
                    case "svg":
                    case "g":
                        group.Children.Add(ReadGroup(child, style));
                        break;
                    case "text":
                        var text = ReadText(child, Style(child, style));
                        if (text != null)
                            group.Children.Add(text);
                        break;
                    default:
                        var shapeStyle = Style(child, style);
                        var geometry = ReadShape(child, shapeStyle);
                        if (geometry != null)
                            group.Children.Add(Paint(geometry, shapeStyle, ParseTransform(Attr(child, "transform"))));
                        break;
                }
            }
            return group;
        }

        private Geometry ReadShape(XElement e, Dictionary<string, string> style)
        {
            double N(string name) => Num(Attr(e, name) ?? "0");
            switch (e.Name.LocalName)
            {
                case "path":
                    var data = Attr(e, "d");
                    if (string.IsNullOrWhiteSpace(data))
                        return null;
                    // WPF reads the SVG path syntax; its default fill rule is even-odd, SVG's is nonzero.
                    var rule = style.TryGetValue("fill-rule", out var r) && r == "evenodd" ? "F0 " : "F1 ";
                    var geometry = Geometry.Parse(rule + data);
                    return _settings.OptimizePath ? geometry : PathGeometry.CreateFromGeometry(geometry);
                case "rect":
                    var rx = N("rx") > 0 ? N("rx") : N("ry");
                    var ry = N("ry") > 0 ? N("ry") : rx;
                    return new RectangleGeometry(new Rect(N("x"), N("y"), N("width"), N("height")), rx, ry);
                case "circle":
                    return new EllipseGeometry(new Point(N("cx"), N("cy")), N("r"), N("r"));
                case "ellipse":
                    return new EllipseGeometry(new Point(N("cx"), N("cy")), N("rx"), N("ry"));
                case "line":
                    return new LineGeometry(new Point(N("x1"), N("y1")), new Point(N("x2"), N("y2")));
                case "polyline":
                case "polygon":
                    var points = Numbers(Attr(e, "points") ?? "");
                    if (points.Length < 4)
                        return null;
                    var figure = new PathFigure { StartPoint = new Point(points[0], points[1]), IsClosed = e.Name.LocalName == "polygon" };
                    for (var i = 2; i + 1 < points.Length; i += 2)
                        figure.Segments.Add(new LineSegment(new Point(points[i], points[i + 1]), true));
                    return new PathGeometry(new[] { figure });
                default:
                    return null;
            }
        }

        private Drawing ReadText(XElement e, Dictionary<string, string> style)
        {
            var content = e.Value.Trim();
            if (content.Length == 0)
                return null;
            style.TryGetValue("font-family", out var family);
            var size = style.TryGetValue("font-size", out var s) ? Num(s.Replace("px", "")) : 16;
            var weight = style.TryGetValue("font-weight", out var w) && (w == "bold" || w == "700") ? FontWeights.Bold : FontWeights.Normal;
            var formatted = new FormattedText(content, Inv, FlowDirection.LeftToRight,
                new Typeface(new FontFamily(family ?? "Segoe UI"), FontStyles.Normal, weight, FontStretches.Normal),
                size, Brushes.Black, 1.0);
            // SVG places text by its baseline.
            var origin = new Point(Num(Attr(e, "x") ?? "0"), Num(Attr(e, "y") ?? "0") - formatted.Baseline);
            var transform = ParseTransform(Attr(e, "transform"));
            if (_settings.TextAsGeometry)
                return Paint(formatted.BuildGeometry(origin), style, transform);

            var group = new DrawingGroup { Transform = transform };
            formatted.SetForegroundBrush(ParsePaint(style.TryGetValue("fill", out var fill) ? fill : "black"));
            using (var context = group.Open())
                context.DrawText(formatted, origin);
            return group;
        }

        private static GeometryDrawing Paint(Geometry geometry, Dictionary<string, string> style, Transform transform)
        {
            if (transform != null)
                geometry.Transform = transform;
            var fill = ParsePaint(style.TryGetValue("fill", out var f) ? f : "black");
            if (fill != null && style.TryGetValue("fill-opacity", out var fo))
                fill.Opacity = Num(fo);
            Pen pen = null;
            var stroke = ParsePaint(style.TryGetValue("stroke", out var s) ? s : "none");
            if (stroke != null)
            {
                if (style.TryGetValue("stroke-opacity", out var so))
                    stroke.Opacity = Num(so);
                pen = new Pen(stroke, style.TryGetValue("stroke-width", out var width) ? Num(width.Replace("px", "")) : 1);
                if (style.TryGetValue("stroke-linecap", out var cap))
                    pen.StartLineCap = pen.EndLineCap = cap == "round" ? PenLineCap.Round : cap == "square" ? PenLineCap.Square : PenLineCap.Flat;
                if (style.TryGetValue("stroke-linejoin", out var join))
                    pen.LineJoin = join == "round" ? PenLineJoin.Round : join == "bevel" ? PenLineJoin.Bevel : PenLineJoin.Miter;
            }
            return new GeometryDrawing(fill, pen, geometry);
        }

        private static Brush ParsePaint(string paint)
        {
            paint = paint.Trim();
            if (paint == "none" || paint == "transparent")
                return null;
            if (paint == "currentColor")
                return new SolidColorBrush(Colors.Black);
            var rgb = Regex.Match(paint, @"^rgb\(\s*([\d.]+)(%?)\s*,\s*([\d.]+)(%?)\s*,\s*([\d.]+)(%?)\s*\)$");
            if (rgb.Success)
            {
                byte C(int i) => (byte)Math.Round(Math.Min(255, Num(rgb.Groups[i].Value) * (rgb.Groups[i + 1].Value == "%" ? 2.55 : 1)));
                return new SolidColorBrush(Color.FromRgb(C(1), C(3), C(5)));
            }
            if (paint.StartsWith("url(", StringComparison.Ordinal))
                throw new NotSupportedException($"Paint {paint} (gradient or pattern) is not read.");
            return new SolidColorBrush((Color)ColorConverter.ConvertFromString(paint));
        }

        /// <summary>The element's presentation attributes and style="..." over those inherited from its parents.</summary>
        private static Dictionary<string, string> Style(XElement e, Dictionary<string, string> inherited)
        {
            var style = new Dictionary<string, string>(inherited);
            style.Remove("opacity");
            foreach (var name in new[] { "fill", "fill-opacity", "fill-rule", "stroke", "stroke-width", "stroke-opacity",
                         "stroke-linecap", "stroke-linejoin", "opacity", "font-family", "font-size", "font-weight" })
            {
                var value = Attr(e, name);
                if (value != null)
                    style[name] = value.Trim();
            }
            foreach (var declaration in (Attr(e, "style") ?? "").Split(';'))
            {
                var colon = declaration.IndexOf(':');
                if (colon > 0)
                    style[declaration.Substring(0, colon).Trim()] = declaration.Substring(colon + 1).Trim();
            }
            return style;
        }

        private static Transform ViewBox(XElement svg)
        {
            var box = Numbers(Attr(svg, "viewBox") ?? "");
            if (box.Length != 4 || box[2] <= 0 || box[3] <= 0)
                return null;
            var width = Attr(svg, "width");
            var height = Attr(svg, "height");
            var sx = width != null && !width.EndsWith("%") ? Num(Regex.Replace(width, "[a-z]+$", "")) / box[2] : 1;
            var sy = height != null && !height.EndsWith("%") ? Num(Regex.Replace(height, "[a-z]+$", "")) / box[3] : sx;
            if (width == null)
                sx = sy;
            var matrix = new Matrix(1, 0, 0, 1, -box[0], -box[1]);
            matrix.Scale(sx, sy);
            return matrix.IsIdentity ? null : new MatrixTransform(matrix);
        }

        private static Transform ParseTransform(string text)
        {
            if (string.IsNullOrWhiteSpace(text))
                return null;
            var matrix = Matrix.Identity;
            foreach (Match m in Regex.Matches(text, @"(\w+)\s*\(([^)]*)\)"))
            {
                var a = Numbers(m.Groups[2].Value);
                var step = Matrix.Identity;
                switch (m.Groups[1].Value)
                {
                    case "matrix" when a.Length == 6:
                        step = new Matrix(a[0], a[1], a[2], a[3], a[4], a[5]);
                        break;
                    case "translate" when a.Length >= 1:
                        step.Translate(a[0], a.Length > 1 ? a[1] : 0);
                        break;
                    case "scale" when a.Length >= 1:
                        step.Scale(a[0], a.Length > 1 ? a[1] : a[0]);
                        break;
                    case "rotate" when a.Length >= 1:
                        step.RotateAt(a[0], a.Length > 2 ? a[1] : 0, a.Length > 2 ? a[2] : 0);
                        break;
                    case "skewX" when a.Length == 1:
                        step.Skew(a[0], 0);
                        break;
                    case "skewY" when a.Length == 1:
                        step.Skew(0, a[0]);
                        break;
                }
                // SVG lists transforms outermost first: each one applies after those to its right.
                matrix = step * matrix;
            }
            return new MatrixTransform(matrix);
        }

        private static string Attr(XElement e, string name) => e.Attribute(name)?.Value;

        private static double Num(string s) => double.Parse(s.Trim(), NumberStyles.Float, Inv);

        private static double[] Numbers(string s) =>
            Regex.Matches(s, @"[-+]?(\d+\.?\d*|\.\d+)([eE][-+]?\d+)?").Cast<Match>().Select(m => Num(m.Value)).ToArray();
    }
}
