/*
 * A menu header entry with text and an icon. The constructor fixes its type to Header.
 */
namespace BrabeTia.MvvmApp.Models.MenuModels
{
    public class MenuNodeModel : MenuItemBaseModel
    {
        public string Text { get; set; }

        public string IconName { get; set; }

        public MenuNodeModel()
        {
            Type = MenuItemType.Header;
        }
    }
}
