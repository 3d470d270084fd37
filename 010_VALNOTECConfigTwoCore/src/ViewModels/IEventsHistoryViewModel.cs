namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// The events history page; the desktop registers its own class for it.
    /// </summary>
    public interface IEventsHistoryViewModel
    {
    }
}
