/*
 * Adds emergency-button settings, held as a single int.
 */
namespace GaltaLio.Domain.WirelessDevices
{
    public interface ISirenWithEmergencyButtons
    {
        int EmergencyButtons { get; set; }
    }
}
