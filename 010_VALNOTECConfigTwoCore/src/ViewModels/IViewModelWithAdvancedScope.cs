namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// A page with an advanced part that is opened when a search result lies in it.
    /// </summary>
    public interface IViewModelWithAdvancedScope
    {
        bool IsExpanded { get; set; }
    }
}
