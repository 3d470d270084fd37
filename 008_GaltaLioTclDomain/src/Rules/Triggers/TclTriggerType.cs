namespace GaltaLio.Tcl.Domain.Rules.Triggers
{
    /// <summary>
    /// Names where a trigger comes from; the order matters if it is stored as a number.
    /// </summary>
    public enum TclTriggerType
    {
        /// <summary>
        /// Event origination from ControlPanel.
        /// </summary>
        ControlPanelEvent,
        
        /// <summary>
        /// Timetable program.
        /// </summary>
        Timetable,
        
        /// <summary>
        /// Event origination from SmartDevice.
        /// </summary>
        SmartDeviceEvent
    }
}
