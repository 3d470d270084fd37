// Stand-in for MahApps.Metro.Controls.TreeHelper: walks up the visual tree (and the logical tree
// where an element has no visual parent) to the nearest ancestor of the given type.
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;

namespace MahApps.Metro.Controls
{
    public static class TreeHelper
    {
        public static T TryFindParent<T>(this DependencyObject child) where T : DependencyObject
        {
            var parent = GetParent(child);
            while (parent != null && !(parent is T))
                parent = GetParent(parent);
            return parent as T;
        }

        private static DependencyObject GetParent(DependencyObject element)
        {
            if (element == null)
                return null;
            if (element is Visual || element is Visual3D)
                return VisualTreeHelper.GetParent(element) ?? LogicalTreeHelper.GetParent(element);
            if (element is FrameworkContentElement contentElement)
                return contentElement.Parent;
            return LogicalTreeHelper.GetParent(element);
        }
    }
}
