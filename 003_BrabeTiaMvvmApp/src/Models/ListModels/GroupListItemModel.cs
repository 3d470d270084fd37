/*
 * A ListItemModel subtype with no members of its own; it behaves like its base.
 */
namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class GroupListItemModel : ListItemModel
    {
    }
}
