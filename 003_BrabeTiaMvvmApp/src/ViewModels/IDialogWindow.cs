/*
 * Describes a dialog window by its title, stay-on-top flag, hosting MvvmCross view model and a
 * cancellation token source.
 */
using System.Threading;
using MvvmCross.ViewModels;

namespace BrabeTia.MvvmApp.ViewModels
{
    public interface IDialogWindow
    {
        string Title { get; set; }

        bool StaysOnTop { get; set; }

        MvxViewModel HostingModel { get; set; }

        CancellationTokenSource TokenSource { get; set; }
    }
}
