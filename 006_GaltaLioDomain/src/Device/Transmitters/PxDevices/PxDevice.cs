namespace GaltaLio.Domain.Device.Transmitters.PxDevices
{
    /// <summary>
    /// Abstract PX device class, to be derived by the concrete PX classes (which implement the device types).
    /// </summary>
    public abstract class PxDevice : TransmitterDevice
    {
        /// <summary>
        /// C'tor.
        /// </summary>
        protected PxDevice()
        {
        }
    }
}
