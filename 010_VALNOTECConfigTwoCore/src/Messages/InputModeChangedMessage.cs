/*
 * Carries a wired input view model with its name and the input mode it moves from and to; all are
 * settable after construction, and Name starts empty, not null.
 */
using VALNOTEC.Config.Two.Core.ViewModels;
using GaltaLio.Domain.Inputs;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
    public class InputModeChangedMessage : MvxMessage
    {
        public string Name { get; set; } = string.Empty;

        public WiredInputViewModel InputElement { get; set; }

        public InputMode FromMode { get; set; }

        public InputMode ToMode { get; set; }

        public InputModeChangedMessage(object sender) : base(sender)
        {
        }
    }
}
