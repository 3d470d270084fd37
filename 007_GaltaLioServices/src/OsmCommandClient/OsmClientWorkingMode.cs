/*
 * Client working modes, numbered implicitly from Read at 0 in declaration order.
 */
namespace GaltaLio.Services.OsmCommandClient {
    public enum OsmClientWorkingMode {
        Read,
        Write,
        Firmware,
        History,
        SmartRead,
        SmartWrite,
        SmartRefresh,
        WriteViaOcs,
        FirmwareViaOcs
    }
}
