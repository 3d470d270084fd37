/*
 * Converts between configuration bytes and Config objects, and reads and writes typed parameters
 * inside a Config.
 */
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Services
{
    public interface IMemoryMapService
    {
        /// <summary>
        /// checkCrc must be supplied. forceDeviceType defaults to default(DeviceType), which is the
        /// enum's zero value.
        /// </summary>
        Config Deserialize(byte[] config, bool checkCrc, DeviceType forceDeviceType = default(DeviceType));
        byte[] Serialize(Config config, int memorySizeLimit = 0);
        void SetParam(Config config, Param param);
        void SetParam<T>(Config config, object value, params object[] args) where T: Param;
        /// <summary>
        /// The generic accessors pick the parameter by its type T and use args as extra selectors.
        /// The Dta variants accept only DtaParamInPoolData types.
        /// </summary>
        T GetParam<T>(Config config, params object[] args) where T: Param;
        T GetDtaParam<T>(Config config, bool isLittleEndian = false) where T: DtaParamInPoolData;
        void SetDtaParam<T>(Config config, object value, params object[] args) where T: DtaParamInPoolData;
        void SetDtaParam(Config config, DtaParamInPoolData value, bool stringWithZero = true);
        /// <summary>
        /// Returns a bool and passes a message out through the out parameter.
        /// </summary>
        bool Verify(byte[] configByteArray, out string message);
    }
}
