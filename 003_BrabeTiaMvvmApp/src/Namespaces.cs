// Other parts import these namespaces but use no type from them; each holds one internal type so
// that the imports resolve.
namespace BrabeTia.MvvmApp.Clients { internal static class NamespaceMarker { } }
namespace BrabeTia.MvvmApp.Commands { internal static class NamespaceMarker { } }
namespace BrabeTia.MvvmApp.Extensions { internal static class NamespaceMarker { } }
namespace BrabeTia.MvvmApp.Enums { internal static class NamespaceMarker { } }
namespace BrabeTia.MvvmApp.Events { internal static class NamespaceMarker { } }
namespace BrabeTia.MvvmApp.Utils.Enums { internal static class NamespaceMarker { } }
namespace BrabeTia.MvvmApp.Validators { internal static class NamespaceMarker { } }
