using System.Linq;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Utils;

namespace GaltaLio.Factories
{
    /// <summary>
    /// Class used to create remote controllers instances
    /// </summary>
    public static class RemoteControllerFactory
    {
        /// <summary>
        /// Byte that is supposed to be used to indicate that the remote controller is not assigned
        /// </summary>
        public static byte NotAssigned = 255;

        /// <summary>
        /// Creates the remote controller instance with all possible default configurations
        /// </summary>
        /// <returns>Remote controller instance</returns>
        public static RemoteController GetRemoteController(uint index)
        {
            // Only Id is set; User, WirelessDevice and ButtonFunctions keep whatever the
            // RemoteController constructor gives them, so callers must not assume they are filled
            // in.
            RemoteController remoteController = new RemoteController()
            {
                Id = index
            };

            return remoteController;
        }

        /// <summary>
        /// Creates the remote controller instance with all possible default configurations
        /// </summary>
        /// <param name="wirelessDevice">Designated wireless device</param>
        /// <param name="deviceType">The type of the connected Access I/O device</param>
        /// <returns>Remote controller instance</returns>
        public static RemoteController GetRemoteController(WirelessDevice wirelessDevice, Domain.Device.DeviceType deviceType)
        {
            // Button functions start as an empty array rather than null, so a wireless device that
            // is not a remote controller still yields a record whose ButtonFunctions can be read
            // and copied.
            RemoteController remoteController = new RemoteController
            {
                Id = wirelessDevice.Number,
                User = UserFactory.GetUnassignedUser(),
                ButtonFunctions = new UniversalValue[0],
                WirelessDevice = wirelessDevice
            };
            // Only the remote-controller kind of wireless device knows its default button layout;
            // any other kind keeps the empty array.
            var device = wirelessDevice as Domain.WirelessDevices.RemoteControllers.RemoteController;
            if (device != null)
            {
                // Defaults depend on the connected device type, so the same remote can get
                // different functions for different devices.
                remoteController.ButtonFunctions = device.GetButtonsDefaultFunctions(deviceType);
            }

            return remoteController;
        }

        /// <summary>
        /// Creates a copy of the given remote controller
        /// </summary>
        /// <param name="remoteController">Remote controller which is supposed to be copied</param>
        /// <returns>Clone of the remote controller</returns>
        public static RemoteController GetRemoteController(IRemoteController remoteController)
        {
            // User, wireless device and each Snap section are cloned so edits to the copy do not
            // reach the source; the "as" casts give null if a Clone returns another type.
            RemoteController newRemoteController = new RemoteController()
            {
                Id = remoteController.Id,
                User = remoteController.User.Clone() as Domain.Users.IUser,
                WirelessDevice = remoteController.WirelessDevice.Clone() as WirelessDevice,
                SnapLSections = remoteController.SnapLSections.Select(e => e.Clone() as Domain.Snap.Packets.SectionValue).ToList()
            };

            // Button functions are copied into a new array of the same length, so the copy's array
            // can be changed without touching the source; the elements themselves are copied as
            // they are.
            int length = remoteController.ButtonFunctions.Length;
            newRemoteController.ButtonFunctions = new UniversalValue[length];
            System.Array.Copy(remoteController.ButtonFunctions, newRemoteController.ButtonFunctions, length);

            return newRemoteController;
        }
    }
}
