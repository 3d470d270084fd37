/*
 * Names lock kinds with implicit values, from Premises = 0 through DeviceStateDisplayment = 6.
 */
namespace GaltaLio.Domain.Device
{
    public enum LockType
    {
        Premises,
        DefaultsRestoral,
        CommunicationParameters,
        EmbeddedWWWServer,
        TemporarilyBlockAccessAfterFailures,
        FirmwareVersionChange,
        DeviceStateDisplayment
    }
}
