/*
 * WordParam at number 1 that exposes its Value as a DeviceType and starts at None.
 */
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using System;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxDeviceType : WordParam 
    {
        #region Properties

        public DeviceType Type
        {
            get
            {
                var typeNames = Enum.GetNames(typeof (DeviceType));
                // A Value below the count of DeviceType names is cast directly to the enum, and
                // any other Value reads as None. For example, with five names, Value 9 gives None.
                return Value < typeNames.Length ? (DeviceType) Value : DeviceType.None;
            }
            set { this.Value = (ushort)value; }
        }

        #endregion

        #region Constructors

        public CpxDeviceType() : base(1)
        {
            this.Type = DeviceType.None;
        }

        #endregion
    }
}
