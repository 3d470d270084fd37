/*
 * A checkable list row that also carries an icon resource name and a flag marking the icon as SVG.
 */
namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class CheckableWithIconListItemModel : CheckableListItemModel
    {
        public string IconResourceName { get; set; }
        public bool IsSvgImage { get; set; }
    }
}
