// Files of this part import these namespaces but use no type from them; each holds one internal
// type so that the imports resolve.
namespace GaltaLio.Services.Contracts { internal static class NamespaceMarker { } }
namespace GaltaLio.Services.Cryptography { internal static class NamespaceMarker { } }
namespace GaltaLio.Services.SerializationServices { internal static class NamespaceMarker { } }
namespace GaltaLio.Services.ServicesImplementations { internal static class NamespaceMarker { } }
namespace GaltaLio.Services.Snap.DeviceBuilder { internal static class NamespaceMarker { } }
namespace GaltaLio.Services.OsmCommandClient.RemoteCommands { internal static class NamespaceMarker { } }
namespace GaltaLio.Services.OsmCommandClient.Step { internal static class NamespaceMarker { } }
