using System;

namespace VALNOTEC.Config.Two.Core.Attributes
{
    /// <summary>
    /// Marks a view that the presenter shows as a dialog, over the main view or in the window of
    /// the view model that hosts it.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class DialogAttribute : Attribute
    {
    }

    /// <summary>
    /// Marks a view that the presenter shows as a window of its own, beside the main window.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class WindowAttribute : Attribute
    {
    }
}
