/*
 * Shared data for menu entries: the view model shown as content, a shortcut, the entry type, and
 * flags for hiding or disabling the entry for installers and in the start view.
 */
using BrabeTia.MvvmApp.ViewModels;

namespace BrabeTia.MvvmApp.Models.MenuModels
{
    public abstract class MenuItemBaseModel
    {
        public BaseViewModel Content { get; set; }

        public string Shortcut { get; set; }

        public MenuItemType Type { get; set; }

        public bool HiddenForInstaller { get; set; }

        public bool HiddenInStartView { get; set; }

        public bool DisabledInStartView { get; set; }

        public override string ToString()
        {
            // Example: a header node with shortcut F2 prints as "[MenuNodeModel][Header] F2".
            return $"[{GetType().Name}][{Type}] {Shortcut}";
        }
    }
}
