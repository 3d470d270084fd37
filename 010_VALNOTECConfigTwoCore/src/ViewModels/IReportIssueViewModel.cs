namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// The report-issue dialog; the desktop registers its own class for it.
    /// </summary>
    public interface IReportIssueViewModel
    {
    }
}
