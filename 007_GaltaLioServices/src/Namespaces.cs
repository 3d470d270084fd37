// Files of this part import these namespaces but use no type from them; each holds one internal
// type so that the imports resolve.
namespace GaltaLio.Services.Contracts { internal static class NamespaceMarker { } }
namespace GaltaLio.Services.Cryptography { internal static class NamespaceMarker { } }
namespace GaltaLio.Services.SerializationServices { internal static class NamespaceMarker { } }
namespace GaltaLio.Services.ServicesImplementations { internal static class NamespaceMarker { } }
namespace GaltaLio.Services.Snap.DeviceBuilder { internal static class NamespaceMarker { } }
namespace GaltaLio.Services.OsmCommandClient.RemoteCommands { internal static class NamespaceMarker { } }
namespace GaltaLio.Services.OsmCommandClient.Step { internal static class NamespaceMarker { } }
namespace GaltaLio.Core.Network { internal static class NamespaceMarker { } }
namespace GaltaLio.Core.Utils { internal static class NamespaceMarker { } }
namespace GaltaLio.Domain.BaseModel { internal static class NamespaceMarker { } }
namespace GaltaLio.Domain.Consts { internal static class NamespaceMarker { } }
namespace GaltaLio.Domain.Device.Hardware { internal static class NamespaceMarker { } }
namespace GaltaLio.Domain.Firmware { internal static class NamespaceMarker { } }
namespace GaltaLio.Domain.Modules { internal static class NamespaceMarker { } }
namespace GaltaLio.Domain.Predefined { internal static class NamespaceMarker { } }
namespace GaltaLio.Domain.Snap.Variables { internal static class NamespaceMarker { } }
namespace GaltaLio.Domain.Tcl { internal static class NamespaceMarker { } }
// GaltaLio.Enum hides System.Enum from code in GaltaLio.*: such code writes System.Enum.
namespace GaltaLio.Enum { internal static class NamespaceMarker { } }
namespace GaltaLio.Models.Interfaces { internal static class NamespaceMarker { } }
