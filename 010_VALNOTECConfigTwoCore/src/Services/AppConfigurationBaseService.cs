/*
 * Keeps app-wide configuration state for a session: the loaded base configuration, an admin code,
 * OSM login values, and the last service or installer code entered for each device family group.
 * Subclasses supply loading, saving and the base configuration through the abstract members.
 * GetConfiguration and GetConnectionType fetch the base configuration lazily through
 * ResetConfiguration, but SetDependent and GetOsmConnectionParams read _baseConfig directly, so it
 * must be loaded before they are called. SetDependent registers the IConnectionService
 * implementation in the MvvmCross container according to the configured connection type.
 */
using System.Linq;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Models;
using MvvmCross;
using MvvmCross.IoC;

namespace VALNOTEC.Config.Two.Core.Services
{
    public abstract class AppConfigurationBaseService : IAppConfigurationService
    {
        #region Protected Fields

        /// <summary>
        /// Each family group remembers one code, paired with the serial it was entered for, and a
        /// new Set for the same group overwrites both. Before any Set, the serials are 0 and the
        /// codes are null.
        /// </summary>
        protected string _lastControlPanelCode;
        protected string _lastTransmitterCode;
        protected string _lastDeviceCode;
        protected uint _lastControlPanelSerialNumber;
        protected uint _lastTransmitterSerialNumber;
        protected uint _lastDeviceSerialNumber;

        /// <summary>
        /// These session values are held only in memory, and nothing in this class persists them.
        /// </summary>
        protected string _currentAdminCode;
        protected string _currentOsmPassword;
        protected string _currentOsmSerial;
        protected string _currentOsmDeviceCode;
        protected OsmDeviceType _currentOsmDeviceType;

        /// <summary>
        /// ResetConfiguration loads this lazily from the subclass's GetBaseConfiguration.
        /// </summary>
        protected AppConfigurationBase _baseConfig;

        #endregion

        #region Protected Abstract Methods

        protected abstract void LoadConfiguration();

        #endregion

        #region Public Abstract Methods

        public abstract string GetSkipVersion();

        public abstract void SetSkipVersion(string number);

        public abstract AppConfigurationBase GetBaseConfiguration();

        public abstract string GetConnectionName();

        public abstract string GetInformationConnectionName();

        public abstract void PrepareConfiguration();

        #endregion

        #region Constructor

        /// <summary>
        /// The OSM session values stay null until their setters run.
        /// </summary>
        public AppConfigurationBaseService()
        {
            _currentOsmPassword = null;
            _currentOsmSerial = null;
            _currentOsmDeviceCode = null;
        }

        #endregion

        #region Public Methods

        public string GetAdminCode()
        {
            return _currentAdminCode;
        }

        public void SetAdminCode(string code)
        {
            _currentAdminCode = code;
        }

        /// <summary>
        /// CP family codes go to the control panel slot, LX and PX share the transmitter slot, and
        /// every other family uses the device slot.
        /// </summary>
        public void SetServiceOrInstallerCode(uint serialNumber, DeviceType type, string code)
        {
            var family_type = Device.DeviceTypeToFamilyType(type);
            if (family_type == FamilyType.CP)
            {
                _lastControlPanelSerialNumber = serialNumber;
                _lastControlPanelCode = code;
            }
            else if (family_type == FamilyType.LX || family_type == FamilyType.PX)
            {
                _lastTransmitterSerialNumber = serialNumber;
                _lastTransmitterCode = code;
            }
            else
            {
                _lastDeviceSerialNumber = serialNumber;
                _lastDeviceCode = code;
            }
                
        }

        /// <summary>
        /// Returns the remembered code only when serialNumber matches the serial stored for that
        /// slot, and otherwise returns the family's default service code. Example: after
        /// SetServiceOrInstallerCode(100, a CP type, "1234"), serial 100 yields "1234" and serial
        /// 101 yields the CP default. Before any Set, serial 0 matches the zeroed field and yields
        /// null.
        /// </summary>
        public string GetServiceOrInstallerCode(uint serialNumber, DeviceType type)
        {
            var family_type = Device.DeviceTypeToFamilyType(type);
            if (family_type == FamilyType.CP)
            {
                if (serialNumber != _lastControlPanelSerialNumber)
                    return Device.DefaultServiceCodeForFamily(family_type);
                return _lastControlPanelCode;
            }
            else if (family_type == FamilyType.LX || family_type == FamilyType.PX)
            {
                if (serialNumber != _lastTransmitterSerialNumber)
                    return Device.DefaultServiceCodeForFamily(family_type);
                return _lastTransmitterCode;
            }
            else
            {
                if (serialNumber != _lastDeviceSerialNumber)
                    return Device.DefaultServiceCodeForFamily(family_type);
                return _lastDeviceCode;
            }
        }

        /// <summary>
        /// The base save only prepares the configuration, and overrides can add the storing step.
        /// </summary>
        public virtual void SaveConfiguration()
        {
            PrepareConfiguration();
        }

        /// <summary>
        /// Builds the configuration on first use, so the result is null only if
        /// GetBaseConfiguration returned null.
        /// </summary>
        public object GetConfiguration()
        {
            if (_baseConfig == null)
                ResetConfiguration();

            return _baseConfig;
        }

        public string GetOsmSerial()
        {
            return _currentOsmSerial;
        }

        public void SetOsmSerial(string serialNumber)
        {
            _currentOsmSerial = serialNumber;
        }

        public string GetOsmPassword()
        {
            return _currentOsmPassword;
        }

        public void SetOsmPassword(string password)
        {
            _currentOsmPassword = password;
        }

        public string GetOsmDeviceCode()
        {
            return _currentOsmDeviceCode;
        }

        public void SetOsmDeviceCode(string code)
        {
            _currentOsmDeviceCode = code;
        }

        public OsmDeviceType GetOsmDeviceType()
        {
            return _currentOsmDeviceType;
        }

        public void SetOsmDeviceType(OsmDeviceType deviceType)
        {
            _currentOsmDeviceType = deviceType;
        }

        public void ResetConfiguration()
        {
            _baseConfig = GetBaseConfiguration();
        }

        public void SetDependent()
        {
            // Requires _baseConfig to be loaded. OsmServer maps to OsmConnectionService, other
            // values inside the checked range map to SnapConnectionService, and values outside
            // that range register nothing. The container builds the singleton on first resolve.
            switch (_baseConfig.ConnectionType)
            {
                case ConnectionType.OsmServer:
                    Mvx.IoCProvider.LazyConstructAndRegisterSingleton<IConnectionService, OsmConnectionService>();
                    break;
                default:
                    if (_baseConfig.ConnectionType >= default(ConnectionType) && _baseConfig.ConnectionType <= ConnectionType.OsmServer + 1)
                        Mvx.IoCProvider.LazyConstructAndRegisterSingleton<IConnectionService, SnapConnectionService>();
                    break;
            }
        }

        public ConnectionType GetConnectionType()
        {
            if (_baseConfig == null)
                ResetConfiguration();

            return _baseConfig.ConnectionType;
        }

        public OsmDeviceConnection GetOsmConnectionParams()
        {
            // Returns null for any connection type other than OsmServer, and _baseConfig must
            // already be loaded.
            if (_baseConfig.ConnectionType != ConnectionType.OsmServer)
                return null;

            // Finds the OSM connection whose Id equals ConnectionId. SingleOrDefault throws if
            // several entries match and gives null if none does; in that case IP, Port and
            // AnalyzerName stay null while the session OSM values are still filled in.
            var connectionObj = _baseConfig.OsmConnections.SingleOrDefault(e => e.Id.Equals(_baseConfig.ConnectionId));
            return new OsmDeviceConnection
            {
                ConnectionName = "name",
                DeviceType = _currentOsmDeviceType,
                OsmPassword = _currentOsmPassword,
                AccessCode = _currentOsmDeviceCode,
                SerialNumber = _currentOsmSerial,
                IP = connectionObj?.IP,
                Port = connectionObj?.Port,
                AnalyzerName = connectionObj?.AnalyzerName
            };
        }

        public void SetOsmConnectionParams(OsmDeviceConnection osmDeviceConnection)
        {
        }

        #endregion
    }
}
