/*
 * Holds a wired transmitter output as a bindable model. The copying constructor takes its
 * partition map, reaction time, connectivity-watchdog and signal-loss triggers, activating phone
 * numbers and per-input activation states from an `ITransmitterWiredOutput`. It copies each
 * collection into a new one and keeps the device that formats the output's names. The
 * parameterless constructor starts both the partition map and the phone list empty. `Clone`
 * converts the model back to a domain output through `OutputFactory`.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Outputs;
using GaltaLio.Factories;
using GaltaLio.Interfaces;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Models;
using VALNOTEC.Config.Two.Core.Models.ListModels;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableTransmitter;
using MvvmCross.ViewModels;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
    public class WiredOutputTransmitterObservable : MvxNotifyPropertyChanged,IListItem, ITransmitterWiredOutput,IDisplayNameShortModel
    {
        private ushort _id;

        private IDictionary<short, bool> _partitions;

        private IList<ListItemPartitionModel> _partitionInfo;

        private uint _reactionTime;

        private bool _activateWhenMobileDataWatchdog;

        private bool _activateWhenMobileNetworkWatchdog;

        private bool _activateWhenWifiDataWatchdog;

        private bool _activateWhenEthernetWatchdog;

        private bool _activateWhenNoConnectionToServer;

        private bool _activateWhenNoGsmSignal;

        private bool _activateWhenNoWifiSignal;

        private IList<string> _activatePhoneNumbers;

        private readonly IDevice _device;

        private IList<ActiveOutputByInputStates> _activeOutputByInputStates;

        public virtual ushort Id
        {
            get => _id;
            set
            {
                // `DisplayName` is computed by the device formatter from this object, so it is
                // announced whenever the id changes.
                SetProperty(ref _id, value);
                RaisePropertyChanged(() => DisplayName);
            }
        }

        public IDictionary<short, bool> Partitions
        {
            get => _partitions;
            set => SetProperty(ref _partitions, value);
        }

        public IList<ListItemPartitionModel> PartitionInfo
        {
            get => _partitionInfo;
            set => SetProperty(ref _partitionInfo, value);
        }

        public uint ReactionTime
        {
            get => _reactionTime;
            set => SetProperty(ref _reactionTime, value);
        }

        public bool ActivateWhenMobileDataWatchdog
        {
            get => _activateWhenMobileDataWatchdog;
            set => SetProperty(ref _activateWhenMobileDataWatchdog, value);
        }

        public bool ActivateWhenMobileNetworkWatchdog
        {
            get => _activateWhenMobileNetworkWatchdog;
            set => SetProperty(ref _activateWhenMobileNetworkWatchdog, value);
        }

        public bool ActivateWhenWifiDataWatchdog
        {
            get => _activateWhenWifiDataWatchdog;
            set => SetProperty(ref _activateWhenWifiDataWatchdog, value);
        }

        public bool ActivateWhenEthernetWatchdog
        {
            get => _activateWhenEthernetWatchdog;
            set => SetProperty(ref _activateWhenEthernetWatchdog, value);
        }

        public bool ActivateWhenNoConnectionToServer
        {
            get => _activateWhenNoConnectionToServer;
            set => SetProperty(ref _activateWhenNoConnectionToServer, value);
        }

        public bool ActivateWhenNoGsmSignal
        {
            get => _activateWhenNoGsmSignal;
            set => SetProperty(ref _activateWhenNoGsmSignal, value);
        }

        public bool ActivateWhenNoWifiSignal
        {
            get => _activateWhenNoWifiSignal;
            set => SetProperty(ref _activateWhenNoWifiSignal, value);
        }

        public IList<string> ActivatePhoneNumbers
        {
            get => _activatePhoneNumbers;
            set => SetProperty(ref _activatePhoneNumbers, value);
        }

        /// <summary>
        /// True when at least one activating phone number is listed; both constructors start the
        /// list non-null.
        /// </summary>
        public bool IsActivePhoneNumber => _activatePhoneNumbers.Count > 0;

        /// <summary>
        /// Virtual, so derived outputs can change naming; the base version casts the stored device
        /// to `IOutputFormattingDevice` and asks it to format this output.
        /// </summary>
        public virtual string DisplayName => (_device as IOutputFormattingDevice).FormatOutputName(this);

        /// <summary>
        /// The short name used by compact views, formatted the same way through the device.
        /// </summary>
        public virtual string DisplayNameShort => (_device as IOutputFormattingDevice).FormatOutputNameShort(this);

        public string IconResourceName => "Out";

        public IList<ActiveOutputByInputStates> ActiveOutputByInputStates
        {
            get => _activeOutputByInputStates;
            set => SetProperty(ref _activeOutputByInputStates, value);
        }

        public override string ToString()
        {
            return DisplayName;
        }

        public WiredOutputTransmitterObservable()
        {
            // Both collections start empty, so a default instance reports no partitions and
            // `IsActivePhoneNumber` false.
            Partitions = new Dictionary<short, bool>();
            ActivatePhoneNumbers = new List<string>();
        }

        public WiredOutputTransmitterObservable(IDevice device, ITransmitterWiredOutput output) : this()
        {
            Id = output.Id;
            // A new dictionary with the same entries, so toggling partitions here leaves the
            // source output's map unchanged.
            Partitions = new Dictionary<short, bool>(output.Partitions);
            ReactionTime = output.ReactionTime;
            ActivateWhenMobileNetworkWatchdog = output.ActivateWhenMobileNetworkWatchdog;
            ActivateWhenMobileDataWatchdog = output.ActivateWhenMobileDataWatchdog;
            ActivateWhenEthernetWatchdog = output.ActivateWhenEthernetWatchdog;
            ActivateWhenNoGsmSignal = output.ActivateWhenNoGsmSignal;
            ActivateWhenNoConnectionToServer = output.ActivateWhenNoConnectionToServer;
            // A new list of the same numbers, so adding or removing numbers here does not alter
            // the source output.
            ActivatePhoneNumbers = new List<string>(output.ActivatePhoneNumbers);
            ActivateWhenWifiDataWatchdog = output.ActivateWhenWifiDataWatchdog;
            ActivateWhenNoWifiSignal = output.ActivateWhenNoWifiSignal;
            // A new list holding the same elements; adding or removing states here does not change
            // the source's list.
            this.ActiveOutputByInputStates = new List<ActiveOutputByInputStates>(output.ActiveOutputByInputStates);
            // The device is stored last; until this line the name formatting has no device to
            // call.
            this._device = device;
        }

        /// <summary>
        /// Builds a domain wired output from this model's current values.
        /// </summary>
        public object Clone()
        {
            return OutputFactory.GetTransmitterWiredOutput(this);
        }
    }
}
