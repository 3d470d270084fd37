namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// The theme editor dialog; the desktop registers its own class for it.
    /// </summary>
    public interface IThemeEditorViewModel
    {
    }
}
