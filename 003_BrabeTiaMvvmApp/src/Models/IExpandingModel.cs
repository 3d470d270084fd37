/*
 * Exposes a settable IsExpanded flag together with a read-only ExpandCommand.
 */
using System;
using System.Windows.Input;

namespace BrabeTia.MvvmApp.Models
{
    public interface IExpandingModel
    {
        Boolean IsExpanded { get; set; }

        ICommand ExpandCommand { get; }
    }
}
