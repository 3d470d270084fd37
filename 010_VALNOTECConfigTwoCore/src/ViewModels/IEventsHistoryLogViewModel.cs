namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// The list part of the events history page.
    /// </summary>
    public interface IEventsHistoryLogViewModel
    {
    }
}
