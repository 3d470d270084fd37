/*
 * A checkable list row type that adds no members to CheckableListItemModel.
 */
namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class MovableCheckableListItemModel : CheckableListItemModel
    {
    }
}
