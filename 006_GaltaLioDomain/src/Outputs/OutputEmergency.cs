namespace GaltaLio.Domain.Outputs
{
    /// <summary>
    /// Emergency class.
    /// </summary>
    public class OutputEmergency
    {
        /// <summary>
        /// Values are single bits so several buttons can be combined in one Value.
        /// </summary>
        public enum EventButton
        {
            [System.ComponentModel.Description("Fire")]
            Fire = 1,
            [System.ComponentModel.Description("Help")]
            Help = 1 << 1,
            [System.ComponentModel.Description("Panic")]
            Panic = 1 << 2,
            [System.ComponentModel.Description("Silent")]
            Silent = 1 << 3
        }

        /// <summary>
        /// Gets or sets the value.
        /// </summary>
        public EventButton Value { get; set; }

        /// <summary>
        /// Adds the emergency.
        /// </summary>
        /// <param name="emergency">Emergency.</param>
        public void AddEmergency(EventButton emergency)
        {
            // Sets the bit; adding the same button twice leaves Value unchanged.
            Value |= emergency;

        }

        /// <summary>
        /// Removes the emergency.
        /// </summary>
        /// <param name="emergency">Emergency.</param>
        public void RemoveEmergency(EventButton emergency)
        {
            // Clears only this bit; removing an absent button has no effect.
            Value &= ~emergency;
        }

        /// <summary>
        /// Hases the emergency.
        /// </summary>
        /// <returns><c>true</c>, if emergency was hased, <c>false</c> otherwise.</returns>
        /// <param name="emergency">Emergency.</param>
        public bool HasEmergency(EventButton emergency)
        {
            // True if any bit of the argument is set, so a combined argument matches when just one
            // of its buttons is present.
            return (Value & emergency) != 0;
        }
    }
}
