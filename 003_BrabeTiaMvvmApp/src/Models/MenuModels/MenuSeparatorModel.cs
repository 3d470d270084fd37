/*
 * A menu separator entry whose constructor fixes its type to Separator.
 */
namespace BrabeTia.MvvmApp.Models.MenuModels
{
    public class MenuSeparatorModel : MenuItemBaseModel
    {
        public MenuSeparatorModel()
        {
            Type = MenuItemType.Separator;
        }
    }
}
