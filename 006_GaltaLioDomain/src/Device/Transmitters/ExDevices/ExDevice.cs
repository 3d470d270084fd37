namespace GaltaLio.Domain.Device.Transmitters.ExDevices
{
    /// <summary>
    /// Abstract EX device class, to be derived by classes which implement the device types.
    /// </summary>
    public abstract class ExDevice : TransmitterDevice
    {
        /// <summary>
        /// C'tor.
        /// </summary>
        protected ExDevice()
        {
        }
    }
}
