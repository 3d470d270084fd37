/*
 * Base for remote controllers. It supplies default button image names and resolves the default
 * function of each button for a given panel type from the map that a subclass provides.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Utils;

namespace GaltaLio.Domain.WirelessDevices.RemoteControllers
{
    public abstract class RemoteController : WirelessDevice
    {
        #region[public property]

        /// <summary>
        /// Four RC-10 images by default; models with a different button count override this.
        /// </summary>
        public virtual IList<string> ButtonsImageNames => new List<string> { "RC_10_Button1", "RC_10_Button2", "RC_10_Button3", "RC_10_Button4" };

        public virtual Dictionary<DeviceType, UniversalValue[]> ButtonsDefaultFunctions { get; }

        public override WirelessDeviceType Type => WirelessDeviceType.RemoteController;

        #endregion

        #region[public function]

        /// <summary>
        /// Looks for the exact panel type first, then for the DeviceType.None entry. It returns
        /// null when neither key exists or when ButtonsDefaultFunctions is null, and null is what
        /// this base getter returns since nothing assigns it.
        /// </summary>
        public UniversalValue[] GetButtonsDefaultFunctions(DeviceType deviceType)
        {
            // Read once into a local, because a getter may build a new dictionary on each access.
            var defaultFunctions = ButtonsDefaultFunctions;
            if (defaultFunctions == null) return null;
            if (defaultFunctions.TryGetValue(deviceType, out var result)) return result;
            return defaultFunctions.TryGetValue(DeviceType.None, out result) ? result : null;
        }

        #endregion
    }
}
