/*
 * Holds a wired transmitter input as a bindable model. The parameterless constructor resolves
 * `IDataContext` from the MvvmCross container and starts with an empty partition map. The copying
 * constructor chains to it, copies every setting from an `ITransmitterWiredInput`, and stores the
 * device used to format names. Arming status is not stored: it is read live from the context's
 * current observable device by matching partitions' arming inputs against this input's `Id`.
 * `Clone` converts back through `InputFactory`.
 */
using System.Collections.Generic;
using System.Linq;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.Partitions;
using GaltaLio.Factories;
using GaltaLio.Interfaces;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Models;
using VALNOTEC.Config.Two.Core.Models.ListModels;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableTransmitter;
using MvvmCross;
using MvvmCross.ViewModels;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
    public class WiredInputTransmitterObservable : MvxNotifyPropertyChanged, IListItem, ITransmitterWiredInput, IDisplayNameShortModel
    {
        private short _id;

        private string _name;

        private InputMode _mode;

        private InputResponseType _responseType;

        private uint _sensitivity;

        private bool _isInterlocking;

        private uint _interlockingViolations;

        private uint _interlockingPeriod;

        private IDictionary<short, bool> _partitions;

        private IList<ListItemPartitionModel> _partitionInfo;

        private bool _isLocked;

        private readonly IDataContext _context;

        private readonly IDevice _device;

        public short Id
        {
            get => _id;
            set
            {
                SetProperty(ref _id, value);
                // `DisplayName` is recomputed by the device formatter from this object, so it is
                // announced whenever `Id` or `Name` changes.
                RaisePropertyChanged(() => DisplayName);
            }
        }

        public string Name
        {
            get => _name;
            set
            {
                SetProperty(ref _name, value);
                RaisePropertyChanged(() => DisplayName);
            }
        }

        public InputMode Mode
        {
            get => _mode;
            set
            {
                SetProperty(ref _mode, value);
                // `DisplayMode` is derived from `Mode`, so it is announced here.
                RaisePropertyChanged(() => DisplayMode);
            }
        }

        public InputResponseType ResponseType
        {
            get => _responseType;
            set
            {
                SetProperty(ref _responseType, value);
                // Changing the response type also notifies `IsLocked`, so bound views re-read the
                // lock flag.
                RaisePropertyChanged(() => IsLocked);
            }
        }

        public uint Sensitivity
        {
            get => _sensitivity;
            set => SetProperty(ref _sensitivity, value);
        }

        public string DisplayMode
        {
            // Uses the enum value's description text rather than its identifier.
            get => Functions.EnumDescriptionToString(Mode);
        }

        public bool IsInterlocking
        {
            get => _isInterlocking;
            set => SetProperty(ref _isInterlocking, value);
        }

        public uint InterlockingViolations
        {
            get => _interlockingViolations;
            set => SetProperty(ref _interlockingViolations, value);
        }

        /// <summary>
        /// Backed by the `_interlockingPeriod` field, so the two names refer to the same value.
        /// </summary>
        public uint InterlockingDuration
        {
            get => _interlockingPeriod;
            set => SetProperty(ref _interlockingPeriod, value);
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

        /// <summary>
        /// Returns the first partition in the current observable device whose arming input has this
        /// input's `Id`. Only `PartitionTransmitterObservable` items are considered. The result is
        /// null when no device or partition list is loaded. It is evaluated on every read and
        /// raises no change notification.
        /// </summary>
        private IPartition _armingPartition =>
            _context.ObservableDevice == null || _context.ObservableDevice.Partitions == null
                ? null
                : _context.ObservableDevice.Partitions.FirstOrDefault( p => (p as PartitionTransmitterObservable) != null && (p as PartitionTransmitterObservable).ArmingInput != null && (p as PartitionTransmitterObservable).ArmingInput.Id == this.Id );

        public bool IsArmingInput => _armingPartition != null;

        /// <summary>
        /// Puts the one-based partition number into the template: an arming partition with `Id` 1
        /// replaces `{0}` with `2`. The text is empty when this is not an arming input.
        /// </summary>
        public string ArmingInputText => IsArmingInput ? GaltaLio.Resources.Resource.ArmingPartitionTemplate.Replace("{0}", (_armingPartition.Id + 1).ToString()) : string.Empty;

        /// <summary>
        /// Read from the data context's current device properties on each access.
        /// </summary>
        public bool SupportNamedLines => _context.CurrentContext.Properties.Support.NamedLines;

        public string IconResourceName => "In";

        public string DisplayName
        {
            // Name formatting is delegated to the device passed to the copying constructor.
            get => (_device as IInputFormattingDevice).FormatInputName(this);
        }

        public string DisplayNameShort => (_device as IInputFormattingDevice).FormatInputNameShort(this);

        public override string ToString()
        {
            return this.DisplayName;
        }

        public bool IsLocked
        {
            get => _isLocked;
            set => SetProperty(ref _isLocked, value);
        }

        public WiredInputTransmitterObservable()
        {
            // Both constructors get the context, because the copying one chains to this one first.
            _context = Mvx.IoCProvider.Resolve<IDataContext>();
            Partitions = new Dictionary<short, bool>();
        }

        public WiredInputTransmitterObservable(IDevice device, ITransmitterWiredInput input) : this()
        {
            Id = input.Id;
            Name = input.Name.StringClone();
            Mode = input.Mode;
            // Copies the entries into a new dictionary, so edits to this model's partition flags
            // do not change the source input's map.
            Partitions = new Dictionary<short, bool>(input.Partitions);
            Sensitivity = input.Sensitivity;
            IsInterlocking = input.IsInterlocking;
            InterlockingDuration = input.InterlockingDuration;
            InterlockingViolations = input.InterlockingViolations;
            ResponseType = input.ResponseType;
            IsLocked = input.IsLocked;
            _device = device;
        }
        /// <summary>
        /// Virtual so derived inputs can produce their own domain type; the base version builds a
        /// wired input through `InputFactory`.
        /// </summary>
        public virtual object Clone()
        {
            return InputFactory.GetTransmitterWiredInput(this);
        }
    }
}
