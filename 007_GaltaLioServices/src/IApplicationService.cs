namespace GaltaLio.Services
{
  /// <summary>
  /// Host application information and UI hooks.
  /// </summary>
  public interface IApplicationService
  {
    string GetVerion();

    string GetBuildDate();

      string GetApplicationName();

    string GetBaseDirectory();

    /// <summary>
    /// Lets the host process pending UI events during long synchronous work.
    /// </summary>
    void DoEvents();

    void ShowReportWindow();
  }
}
