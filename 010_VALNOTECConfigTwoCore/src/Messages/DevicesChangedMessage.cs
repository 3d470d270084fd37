/*
 * Carries its sender, an IDevice and a Validates flag, both fixed at construction; callers that
 * omit the flag get true.
 */
using GaltaLio.Domain.Device;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
    public class DevicesChangedMessage : MvxMessage
    {
        public IDevice Device { get; private set; }
        public bool Validates { get; private set; }

        public DevicesChangedMessage(object sender, IDevice device, bool validates = true) : base(sender)
        {
            Device = device;
            Validates = validates;
        }
    }
}
