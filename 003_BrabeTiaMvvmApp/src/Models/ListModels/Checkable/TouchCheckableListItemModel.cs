/*
 * A CheckableListItemModel subtype that adds no members; its empty constructor leaves all setup to
 * the base.
 */
namespace BrabeTia.MvvmApp.Models.ListModels.Checkable
{
    public class TouchCheckableListItemModel : CheckableListItemModel
    {
        #region-- public --

        #region-- construction --

        public TouchCheckableListItemModel()
        { }

        #endregion construction

        #endregion public
    }
}
