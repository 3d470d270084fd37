// Files of part 011 import this namespace but use no type from it; it holds one internal type so
// that the import resolves. The visual-tree searches are extension methods of BehaviorHelper.
namespace BrabeTia.Desktop.Extensions { internal static class NamespaceMarker { } }
