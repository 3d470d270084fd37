namespace VALNOTEC.Config.Two.Core.ViewModels.AddConnectionViewModels
{
    /// <summary>
    /// The add/edit connection dialog; the desktop registers one shared instance of its own class.
    /// </summary>
    public interface IAddConnectionViewModel
    {
    }
}
