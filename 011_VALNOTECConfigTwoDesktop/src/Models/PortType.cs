/*
 * Kinds of connection port: Bluetooth, serial RS232 or USB.
 */
namespace VALNOTEC.Config.Two.Desktop.Models {
    public enum PortType {
        Bluetooth,
        RS232,
        USB
    }
}
