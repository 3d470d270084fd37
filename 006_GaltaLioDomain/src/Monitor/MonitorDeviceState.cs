using System.ComponentModel;

namespace GaltaLio.Domain.Monitor
{
    /// <summary>
    /// Descriptions such as "NoViolation2" are display keys that differ from the member names.
    /// </summary>
    public enum MonitorDeviceState
    {
        /// <summary>
        /// No violation, sensor is in initial state
        /// </summary>
        [Description("NoViolation2")]
        NoViolation = 0x0,

        /// <summary>
        /// Sensor is in violated state
        /// </summary>
        [Description("Violation")]
        Violation,

        /// <summary>
        /// Sensors is locked at given sensitivity and interlocking parameters
        /// </summary>
        [Description("Lock")]
        Lock,

        /// <summary>
        /// Anti-sabotage protection is activated
        /// </summary>
        [Description("Tamper")]
        Tamper,

        /// <summary>
        /// Sensor is not used and is not monitored
        /// </summary>
        [Description("Unused2")]
        Unused,

        /// <summary>
        /// State is temporary undefined
        /// </summary>
        [Description("NoInformation")]
        NoInformation,

        /// <summary>
        /// Sensor is in OFF state
        /// </summary>
        [Description("Off2")]
        Off,

        /// <summary>
        /// Sensor is in ON state
        /// </summary>
        [Description("On2")]
        On,

        // Members that no name above stands for.
        Arm = 8,
        AssignedOutput = 9
    }
}
