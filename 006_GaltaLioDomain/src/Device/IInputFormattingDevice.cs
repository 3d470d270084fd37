/*
 * Lets a device render an input's name in full or short form.
 */
using GaltaLio.Domain.Inputs;

namespace GaltaLio.Domain.Device
{
    public interface IInputFormattingDevice
    {
        string FormatInputName(IInput input);
        string FormatInputNameShort(IInput input);
    }
}
