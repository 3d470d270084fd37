/*
 * Lets a device render an output's name in full or short form.
 */
using GaltaLio.Domain.Outputs;

namespace GaltaLio.Domain.Device
{
    public interface IOutputFormattingDevice
    {
        string FormatOutputName(IOutput output);
        string FormatOutputNameShort(IOutput output);
    }
}
