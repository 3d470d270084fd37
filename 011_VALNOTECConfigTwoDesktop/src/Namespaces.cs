// Files of this part import these namespaces but use no type from them; each holds one internal
// type so that the imports resolve.
namespace GaltaLio.Logs { internal static class NamespaceMarker { } }
namespace GaltaLio.ResourceData { internal static class NamespaceMarker { } }
namespace GaltaLio.Models.RequestsAndResponses.Responses { internal static class NamespaceMarker { } }
namespace GaltaLio.Domain.Device.WirelessModule { internal static class NamespaceMarker { } }
namespace VALNOTEC.Config.Two.Desktop.Controls { internal static class NamespaceMarker { } }
