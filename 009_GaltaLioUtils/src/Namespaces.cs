// Other parts import these namespaces but use no type from them; each holds one internal type so
// that the imports resolve.
namespace GaltaLio.Utils.Enums { internal static class NamespaceMarker { } }
namespace GaltaLio.Utils.Extensions { internal static class NamespaceMarker { } }
namespace GaltaLio.Utils.Logger { internal static class NamespaceMarker { } }
namespace GaltaLio.Utils.Logger.Logger { internal static class NamespaceMarker { } }
namespace GaltaLio.Utils.Logger.LogMessages { internal static class NamespaceMarker { } }
