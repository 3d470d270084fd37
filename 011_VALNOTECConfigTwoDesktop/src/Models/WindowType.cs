/*
 * Names the four window kinds: main, history, firmware and monitor.
 */
namespace VALNOTEC.Config.Two.Desktop.Models {
    public enum WindowType {
        Main,
        History,
        Firmware,
        Monitor
    }
}
