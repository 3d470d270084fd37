namespace GaltaLio.Domain.Monitor
{
    /// <summary>
    /// Value 0 is the default, meaning towards the unit.
    /// </summary>
    public enum EventsDirection
    {
        /// <summary>
        /// Direction to unit
        /// </summary>
        Normal = 0,

        /// <summary>
        /// Direction to server
        /// </summary>
        Reversed = 1
    }
}
