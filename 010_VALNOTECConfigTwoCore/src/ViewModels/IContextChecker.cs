namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// A right-menu page that needs the opened page to write its fields back into the
    /// configuration before it is shown.
    /// </summary>
    public interface IContextChecker
    {
    }
}
