/*
 * Pairs a smart device with one TclEvent as a list item, raising a change notification whenever
 * either one is replaced. Every instance shows the fixed CalendarText icon.
 */
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Tcl.Domain.Events;
using VALNOTEC.Config.Two.Core.Models;
using MvvmCross.ViewModels;

namespace VALNOTEC.Config.Two.Core.ObservableDevice
{
    public class SmartHomeEventObservable : MvxNotifyPropertyChanged, IListItem
    {
        private ISmartDevice _smartDevice;
        private TclEvent _event;

        public ISmartDevice SmartDevice
        {
            get => _smartDevice;
            set => SetProperty(ref _smartDevice, value);
        }

        public TclEvent Event
        {
            get => _event;
            set => SetProperty(ref _event, value);
        }

        public string IconResourceName => "CalendarText";
    }
}
