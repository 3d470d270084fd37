/*
 * Holds the open dialog windows in one application-wide stack, the most recent on top.
 */
using System.Collections.Generic;
using BrabeTia.MvvmApp.ViewModels;

namespace VALNOTEC.Config.Two.Desktop.Utils
{
    public static class ModalWindowHelper
    {
        public static Stack<IDialogWindow> OpenedDialogs { get; set; } = new Stack<IDialogWindow>();
    }
}
