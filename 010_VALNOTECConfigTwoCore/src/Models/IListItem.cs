namespace VALNOTEC.Config.Two.Core.Models
{
    /// <summary>
    /// An element shown as a row of a list on a page.
    /// </summary>
    public interface IListItem
    {
    }
}
