// Stand-in for MvvmCross.Platforms.Wpf.Presenters.Attributes.MvxWindowPresentationAttribute: marks a
// view that is shown in a window of its own.
using System;

namespace MvvmCross.Platforms.Wpf.Presenters.Attributes
{
    [AttributeUsage(AttributeTargets.Class)]
    public class MvxWindowPresentationAttribute : Attribute
    {
    }
}
