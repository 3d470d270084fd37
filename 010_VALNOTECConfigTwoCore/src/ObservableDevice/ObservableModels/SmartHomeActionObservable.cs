/*
 * Plain bindable holder that pairs a smart device with a name and the action to run on it. Each
 * setter goes through SetProperty, so views are notified only when a value actually changes.
 */
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Tcl.Domain.Actions;
using GaltaLio.Tcl.Domain.Events.Types;

using MvvmCross.ViewModels;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
    public class SmartHomeActionObservable : MvxNotifyPropertyChanged
    {
        #region Backing Data

        private ISmartDevice _smartDevice;
        private string _name;
        private TclAction _action;

        #endregion // Backing Data

        #region Properties

        public ISmartDevice SmartDevice
        {
            get { return _smartDevice; }
            set { SetProperty(ref _smartDevice, value); }
        }

        public string Name
        {
            get { return _name; }
            set { SetProperty(ref _name, value); }
        }

        public TclAction Action
        {
            get { return _action; }
            set { SetProperty(ref _action, value); }
        }

        #endregion // Properties
    }
}
