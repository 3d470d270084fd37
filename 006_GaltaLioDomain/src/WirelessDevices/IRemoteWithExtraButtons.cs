/*
 * Adds an array of function values for a remote's extra buttons.
 */
using GaltaLio.Utils;

namespace GaltaLio.Domain.WirelessDevices
{
    public interface IRemoteWithExtraButtons
    {
        UniversalValue[] ExtraButtonsFunctions { get; set; }
    }
}
