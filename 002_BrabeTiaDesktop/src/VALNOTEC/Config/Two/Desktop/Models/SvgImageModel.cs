using System.Collections.Generic;
using System.Linq;
using System.Windows.Media;
using SharpVectors.Renderers.Wpf;

namespace VALNOTEC.Config.Two.Desktop.Models
{
    /// <summary>
    /// Wrapper for svg images
    /// </summary>
    public class SvgImageModel
    {
        /// <summary>
        /// Root data of the image
        /// </summary>
        public DrawingGroup RootData
        {
            get;
            private set;
        }


        /// <summary>
        /// All geometry drawings of the image
        /// </summary>
        public IList<GeometryDrawing> Geometries
        {
            get;
            private set;
        }

        /// <summary>
        /// Converted, usable image
        /// </summary>
        public DrawingImage ActualImage
        {
            get;
            private set;
        }

        /// <summary>
        /// Color of all geometry drawings, except those which are transparent
        /// </summary>
        public Brush Foreground
        {
            set
            {
                foreach (var d in Geometries)
                {
                    // Drawings with no fill brush stay unfilled; only drawings that already have a
                    // brush get the new one.
                    if (d.Brush != null && d.Brush != value)
                        d.Brush = value;
                }
            }
        }


        /// <summary>
        /// Color of stroke of all geometry drawings, except those which are transparent
        /// </summary>
        public Brush Stroke
        {
            set
            {
                foreach (var d in Geometries)
                {
                    // Drawings without a pen keep having no outline; only existing pens get the
                    // new brush.
                    if (d.Pen != null && d.Pen.Brush != value)
                        d.Pen.Brush = value;
                }
            }
        }

        /// <summary>
        /// Geometries are collected only from nested drawing groups, so geometry drawings placed
        /// directly under the root group are not recoloured by Foreground or Stroke.
        /// </summary>
        public SvgImageModel(DrawingGroup svgData)
        {
            var drawingGroups = GetAllDrawingGroups(svgData);
            Geometries = GetAllGeometryDrawings(drawingGroups);
            RootData = svgData;
            ActualImage = new DrawingImage(svgData);
        }

        public SvgImageModel Clone()
        {
            // The clone gets its own drawing tree, so recolouring the copy leaves the cached
            // original unchanged.
            return new SvgImageModel(RootData.Clone());
        }

        /// <summary>
        /// Get all drawing groups in the root group
        /// </summary>
        /// <param name="root">Root drawing group</param>
        /// <returns>List containing all drawing groups</returns>
        private IList<DrawingGroup> GetAllDrawingGroups(DrawingGroup root)
        {
            var drawingGroups = new List<DrawingGroup>();
            // Depth-first walk: each group is listed before its descendants, and recursion depth
            // grows with the nesting depth.
            foreach (var dg in root.Children.OfType<DrawingGroup>())
            {
                drawingGroups.Add(dg);
                drawingGroups.AddRange(GetAllDrawingGroups(dg));
            }
            return drawingGroups;
        }

        /// <summary>
        /// Get all geometry drawings in all of the drawing groups
        /// </summary>
        /// <param name="drawingGroups">All drawing groups</param>
        /// <returns>List containing all geometry drawings</returns>
        private IList<GeometryDrawing> GetAllGeometryDrawings(IList<DrawingGroup> drawingGroups)
        {
            var drawings = new List<GeometryDrawing>();
            foreach (var gd in drawingGroups)
            {
                drawings.AddRange(gd.Children.OfType<GeometryDrawing>());
            }
            return drawings;
        }
    }
}
