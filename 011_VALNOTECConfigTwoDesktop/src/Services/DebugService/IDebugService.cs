/*
 * Contract that turns the text of a device status log into bytes.
 */
namespace VALNOTEC.Config.Two.Desktop.Services.DebugService {
    public interface IDebugService {
        byte[] ParseDeviceStatusLog( string fileDataText );
    }
}
