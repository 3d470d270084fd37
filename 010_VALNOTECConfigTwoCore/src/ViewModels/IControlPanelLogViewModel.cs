using System;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// The log part of the control panel page; the desktop registers its own class for it.
    /// </summary>
    public interface IControlPanelLogViewModel
    {
        Action<string> ActionDisplayError { get; set; }
    }
}
