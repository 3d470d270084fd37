namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// The import of an old configuration file; the desktop registers its own class for it.
    /// </summary>
    public interface IMigrationViewModel
    {
    }
}
