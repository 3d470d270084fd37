// Stand-in for SharpVectors.Renderers.Wpf.WpfDrawingSettings: how FileSvgReader builds its drawing.
namespace SharpVectors.Renderers.Wpf
{
    public class WpfDrawingSettings
    {
        /// <summary>Accepted for the callers; this reader builds plain drawings that need no runtime library.</summary>
        public bool IncludeRuntime { get; set; } = true;

        /// <summary>Text is drawn as outlined geometry (recolourable like the shapes) instead of glyphs.</summary>
        public bool TextAsGeometry { get; set; }

        /// <summary>Paths become light, frozen stream geometries instead of editable path geometries.</summary>
        public bool OptimizePath { get; set; } = true;
    }
}
