/*
 * Wraps a remote controller as a bindable, user-assignable item. It is placed in group 5 under the
 * remote title, and exposes the controller's button functions and button image names; cloning is
 * delegated to the remote-controller factory.
 */
using GaltaLio.Domain.RemoteController;
using GaltaLio.Domain.Users;
using GaltaLio.Factories;
using GaltaLio.Models;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.ViewModels;
using System.Collections.Generic;
using GaltaLio.Domain.WirelessDevices.RemoteControllers;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
    public class RemoteControllerObservable : UserAssignableDeviceObservable, IRemoteController
    {
        public override ModelGroup Group { get; set; } = new ModelGroup
        {
            GroupId = 5,
            GroupTitle = ((GroupType.Remote)).EnumDescriptionToString()
        };

        /// <summary>
        /// Array of per-button functions. The constructor assigns the controller's array reference
        /// rather than a copy, so element edits are shared with the source.
        /// </summary>
        private UniversalValue[] _buttonFunctions;
        public UniversalValue[] ButtonFunctions
        {
            get { return _buttonFunctions; }
            set
            {
                SetProperty(ref _buttonFunctions, value);
            }
        }

        public IList<string> ButtonImageNames { get; }

        public RemoteControllerObservable(IRemoteController remoteController, ICollection<IUser> users) : base(remoteController, users)
        {
            ButtonFunctions = remoteController.ButtonFunctions;
            // Image names are read only when the wireless device really is a RemoteController; for
            // any other device type this stays null.
            ButtonImageNames = (remoteController.WirelessDevice as GaltaLio.Domain.WirelessDevices.RemoteControllers.RemoteController)?.ButtonsImageNames;
        }

        public override object Clone()
        {
            return RemoteControllerFactory.GetRemoteController(this);
        }
    }
}
