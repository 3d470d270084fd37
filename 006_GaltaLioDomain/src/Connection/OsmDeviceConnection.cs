namespace GaltaLio.Domain.Connection
{
    /// <summary>
    /// OSM Device conenction model
    /// </summary>
    public class OsmDeviceConnection
    {
        /// <summary>
        /// Connection Name
        /// </summary>
        public string ConnectionName { get; set; }

        /// <summary>
        /// Device type
        /// </summary>
        public OsmDeviceType DeviceType { get; set; }

        /// <summary>
        /// Serial Number
        /// </summary>
        public string SerialNumber { get; set; }

        /// <summary>
        /// Key GPRS
        /// </summary>
        public string KeyGPRS { get; set; }

        /// <summary>
        /// Key SMS
        /// </summary>
        public string KeySMS { get; set; }

        /// <summary>
        /// Access code
        /// </summary>
        public string AccessCode { get; set; }

        /// <summary>
        /// OSM password
        /// </summary>
        public string OsmPassword { get; set; }

        /// <summary>
        /// IP address
        /// </summary>
        public string IP { get; set; }

        /// <summary>
        /// Port
        /// </summary>
        public string Port { get; set; }

        /// <summary>
        /// TCP analyzer name
        /// </summary>
        public string AnalyzerName { get; set; }


        /// <summary>
        /// Port as integer number. If conversion failed returns 0.
        /// </summary>
        public int PortInt
        {
            // TryParse sets val to 0 on failure, so an empty, non-numeric or out-of-range Port
            // gives 0.
            get
            {
                int.TryParse(Port, out int val);
                return val;
            }
        }


        /// <summary>
        /// Every string property starts as empty, not null, so string operations and serialisation
        /// need no null checks.
        /// </summary>
        public OsmDeviceConnection()
        {
            ConnectionName = "";
            IP = "";
            Port = "";
            AnalyzerName = "";
            
            DeviceType = OsmDeviceType.CP;
            // The device type defaults to CP.
            SerialNumber = KeySMS = KeyGPRS = AccessCode = OsmPassword = "";
        }

        /// <summary>
        /// Copy constructor that copies every property. A null source throws
        /// NullReferenceException.
        /// </summary>
        public OsmDeviceConnection(OsmDeviceConnection source)
        {
            ConnectionName = source.ConnectionName;
            IP = source.IP;
            Port = source.Port;
            AnalyzerName = source.AnalyzerName;

            DeviceType = source.DeviceType;
            SerialNumber = source.SerialNumber;
            KeyGPRS = source.KeyGPRS;
            KeySMS = source.KeySMS;
            AccessCode = source.AccessCode;
            OsmPassword = source.OsmPassword;
        }
    }

    /// <summary>
    /// Values are character codes, so a single character received from the device can be cast
    /// straight to this enum.
    /// </summary>
    public enum AuthorizationType
    {
        /// <summary>
        /// Nobody is authorized
        /// </summary>
        None = '0', // 48

        /// <summary>
        /// Administrator is authorized, installer is not
        /// </summary>
        Admin = '1', // 49

        /// <summary>
        /// Installer is authorized, administrator is not
        /// </summary>
        Installer = '2', // 50

        /// <summary>
        /// Firmware update, administrator and installer is authorized
        /// </summary>
        FirmwareUpdate = '4', // 52

        /// <summary>
        /// Nobody is authorized, device is temporarily blocked for some seconds
        /// Compare to unexpected response
        /// </summary>
        DeviceTemporarilyBlocked = 'l', // 108

        /// <summary>
        /// Reply byte that is none of the above
        /// </summary>
        R_ = 0
    }
}
