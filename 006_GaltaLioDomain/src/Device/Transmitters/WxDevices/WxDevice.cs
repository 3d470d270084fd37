namespace GaltaLio.Domain.Device.Transmitters.WxDevices
{
    /// <summary>
    /// Abstract WX device class, to be derived by the concrete WX classes (which implement the device types).
    /// </summary>
    public abstract class WxDevice : TransmitterDevice
    {
        /// <summary>
        /// C'tor.
        /// </summary>
        protected WxDevice()
        {
        }
    }
}
