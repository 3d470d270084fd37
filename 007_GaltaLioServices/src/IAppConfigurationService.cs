using GaltaLio.Domain.Connection;

namespace GaltaLio.Services
{
    /// <summary>
    /// Stores application settings, connection parameters and access codes.
    /// </summary>
    public interface IAppConfigurationService
    {
        string GetConnectionName();

        string GetInformationConnectionName();

        OsmDeviceConnection GetOsmConnectionParams();

        void SetOsmConnectionParams(OsmDeviceConnection osmDeviceConnection);

        ConnectionType GetConnectionType();

        /// <summary>
        /// Codes are kept per device, keyed by serial number and device type.
        /// </summary>
        string GetServiceOrInstallerCode(uint serialNumber, Domain.Device.DeviceType type);

        void SetServiceOrInstallerCode(uint serialNumber, Domain.Device.DeviceType type, string code);

        string GetAdminCode();

        void SetAdminCode(string code);

        object GetConfiguration();

        void SaveConfiguration();
        void PrepareConfiguration();
        void SetSkipVersion(string number);
        string GetSkipVersion();
        void SetDependent();

		string GetOsmPassword();

		void SetOsmPassword(string password);

		string GetOsmSerial();

		/// <summary>
		/// The parameter is named password but sets the serial.
		/// </summary>
		void SetOsmSerial(string password);

		string GetOsmDeviceCode();

		void SetOsmDeviceCode(string code);

		OsmDeviceType GetOsmDeviceType();

		void SetOsmDeviceType(OsmDeviceType deviceType);
	}
}
