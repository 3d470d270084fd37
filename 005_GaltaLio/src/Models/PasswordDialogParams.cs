/*
 * Parameters for a password dialog: device identity, dialog type, a first-try flag and the entered
 * codes.
 */
namespace GaltaLio.Models
{
    using GaltaLio.Domain.Connection;
    using GaltaLio.Domain.Device;
    using GaltaLio.Utils;

    public class PasswordDialogParams
    {
        public string SerialNumber { get; set; }

        public DeviceType DeviceType { get; set; }

        public OsmDeviceType OsmDeviceType { get; set; }

        public PasswordDialogType DialogType { get; set; }

        public bool IsFirstTry { get; set; }

        public string DeviceCode { get; set; }

        public string Password { get; set; }

        public string MonitorDeviceCode { get; set; }

        /// <summary>
        /// Defaults to the service-or-installer code dialog on a first try, with an empty code and
        /// password and a serial of "0". The device types and MonitorDeviceCode keep their type
        /// defaults.
        /// </summary>
        public PasswordDialogParams()
        {
            this.DialogType = PasswordDialogType.ServiceOrInstallerCode;
            this.IsFirstTry = true;
            this.DeviceCode = string.Empty;
            this.Password = string.Empty;
            this.SerialNumber = "0";
        }
    }
}
