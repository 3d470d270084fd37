/*
 * View model for editing one transmitter partition: its exit and entry arming delays, an optional
 * arming input, and the wired inputs assigned to it. Initialize loads a
 * PartitionTransmitterObservable and fills the combo boxes and the connected-input list from the
 * shared observable device in the data context, and ViewAppearing rebuilds both lists. Assignments
 * live as boolean flags in each wired input's Partitions dictionary, keyed by partition Id, so
 * adding, removing and choosing an arming input change shared device state directly. UpdateContext
 * later writes the delays, arming input number and assignments into the device config through the
 * memory map service and appends a partition record to the device.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Linq;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter;
using GaltaLio.Domain.Partitions;
using GaltaLio.Factories;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.Utils;
using MvvmCross;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class PartitionTransmitterViewModel : BaseViewModel, IContextUpdater, IHasConnectedDevicesViewModel
    {
        #region Controls
        private GroupListItemModel _generalOptionsGroup = new GroupListItemModel { Text = Resource.Details };
        public GroupListItemModel GeneralOptionsGroup
        {
            get { return _generalOptionsGroup; }
            set { SetProperty(ref _generalOptionsGroup, value); }
        }

        private readonly ComboBoxListItemModel _armingInput = new ComboBoxListItemModel { Text = Resource.ArmingInput };
        /// <summary>
        /// The first entry is cast from -254 and marked "no delay" by its comment. CUSTOM switches
        /// to the numeric selector, which accepts 0 to 3600 seconds. Because CustomValueType is
        /// SEC, UpdateContext reads the choice through SelectedValueInCustomValueType as seconds.
        /// </summary>
        private readonly ComboBoxTimeItemModel _timeForExit = new ComboBoxTimeItemModel
        {
            Text = Resource.ArmingDelayTimeForExit,
            ComboBoxItems = new List<object>
            {
                (TimeElement)(-254), // no delay
                TimeElement.SEC_1_MS_100,
                TimeElement.SEC_1_MS_500,
                TimeElement.SEC_1_MS_700,
                TimeElement.SEC_1_MS_800,
                TimeElement.SEC_2,
                TimeElement.SEC_2_MS_100,
                TimeElement.SEC_2_MS_200,
                TimeElement.SEC_2_MS_500,
                TimeElement.SEC_2_MS_600,
                TimeElement.SEC_2_MS_800,
                TimeElement.SEC_2_MS_900,
                TimeElement.SEC_3,
                TimeElement.SEC_3_MS_100,
                TimeElement.SEC_3_MS_300,
                TimeElement.SEC_3_MS_400,
                TimeElement.SEC_3_MS_500,
                TimeElement.CUSTOM
            },
            CustomValueSelector = new NumericListItemModel
            {
                Text = Resource.ArmingDelayTimeForExit,
                Min = 0,
                Max = 3600,
                Sufix = Resource.UnitSecondSufix
            },
            CustomValueType = TimeValue.TimeType.SEC
        };
        /// <summary>
        /// Same choices and custom range as the exit delay, but a separate instance, so the two
        /// selections never share state.
        /// </summary>
        private readonly ComboBoxTimeItemModel _timeForEntry = new ComboBoxTimeItemModel
        {
            Text = Resource.ArmingDelayTimeForEntry,
            ComboBoxItems = new List<object>
            {
                (TimeElement)(-254), // no delay
                TimeElement.SEC_1_MS_100,
                TimeElement.SEC_1_MS_500,
                TimeElement.SEC_1_MS_700,
                TimeElement.SEC_1_MS_800,
                TimeElement.SEC_2,
                TimeElement.SEC_2_MS_100,
                TimeElement.SEC_2_MS_200,
                TimeElement.SEC_2_MS_500,
                TimeElement.SEC_2_MS_600,
                TimeElement.SEC_2_MS_800,
                TimeElement.SEC_2_MS_900,
                TimeElement.SEC_3,
                TimeElement.SEC_3_MS_100,
                TimeElement.SEC_3_MS_300,
                TimeElement.SEC_3_MS_400,
                TimeElement.SEC_3_MS_500,
                TimeElement.CUSTOM
            },
            CustomValueSelector = new NumericListItemModel
            {
                Text = Resource.ArmingDelayTimeForEntry,
                Min = 0,
                Max = 3600,
                Sufix = Resource.UnitSecondSufix
            },
            CustomValueType = TimeValue.TimeType.SEC
        };

        private PartitionTransmitterObservable _partition;
        public PartitionTransmitterObservable Partition
        {
            get { return _partition; }
            set { SetProperty(ref _partition, value); }
        }

        private ObservableCollection<IInput> _connectedWiredInputs;
        public ObservableCollection<IInput> ConnectedWiredInputs
        {
            get { return _connectedWiredInputs; }
            set { SetProperty(ref _connectedWiredInputs, value); }
        }

        private DeviceSupportedProperties _support;
        public DeviceSupportedProperties Support
        {
            get { return _support; }
            set { SetProperty(ref _support, value); }
        }

        private bool _hasArmingInput;
        public bool HasArmingInput
        {
            get { return _hasArmingInput; }
            set { SetProperty(ref _hasArmingInput, value); }
        }

        #endregion

        private readonly IDataContext _context;
        private readonly IMemoryMapService _memoryMapService;

        /// <summary>
        /// Falls back to an empty string while Partition or its full display name is null.
        /// </summary>
        public override string Title { get { return Partition?.DisplayNameFull ?? string.Empty; } }

        public PartitionTransmitterViewModel(
            IDataContext context,
            IMemoryMapService memoryMapService)
        {
            _context = context;
            _memoryMapService = memoryMapService;
            InitializeGroups();
            AddActions();
            // A placeholder partition is set before Initialize runs, so members that read
            // Partition.Id or Partition.ArmingInput do not meet a null Partition.
            Partition = new PartitionTransmitterObservable();
            ConnectedWiredInputs = new ObservableCollection<IInput>();
            ConnectedWiredInputs.CollectionChanged += ConnectedWiredInputs_CollectionChanged;
        }

        private void ConnectedWiredInputs_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            // Re-raises the change for the property itself, so bindings on ConnectedWiredInputs
            // also refresh when only the collection's content changes.
            RaisePropertyChanged<ObservableCollection<IInput>>(() => ConnectedWiredInputs);
        }

        public override void ViewAppearing()
        {
            UpdateArmingInputsList();
            UpdateConnectedWiredInputsDisplay();
        }

        private void UpdateConnectedWiredInputsDisplay()
        {
            ConnectedWiredInputs.Clear();
            // Keeps inputs whose Partitions dictionary has an entry for this partition's Id and
            // whose flag is true, ordered by Id. For example, an input with flags {2: true, 3:
            // false} is listed in partition 2 but not in partition 3.
            var connectedPartitionWiredInputs = _context.ObservableDevice.WiredInputs.Where(wi => wi.Partitions.ContainsKey(Partition.Id)).Where(wi => wi.Partitions[Partition.Id]).OrderBy(wi => wi.Id).Cast<IInput>();
            // A new collection instance replaces the old one, so the change handler has to be
            // attached again to that new instance.
            ConnectedWiredInputs = new ObservableCollection<IInput>(connectedPartitionWiredInputs);
            ConnectedWiredInputs.CollectionChanged += ConnectedWiredInputs_CollectionChanged;
        }

        public async void AddWiredInputsCommand()
        {
            var device = _context.ObservableDevice;

            var addDeviceViewModel = Mvx.IoCProvider.IoCConstruct<AddDeviceToPartitionViewModel>();
            addDeviceViewModel.CallerPartition = Partition;
            // Candidates are inputs that are not the arming input of any partition, this one
            // included, and that are not flagged true for any other partition. Because the All
            // test also requires every device partition to be a PartitionTransmitterObservable,
            // any other partition type leaves the list empty.
            var availableWiredInputs = device.WiredInputs.Where(w =>
                device.Partitions.All(p => p is PartitionTransmitterObservable partition &&
                                           (partition.ArmingInput == null || !partition.ArmingInput.Equals(w)))
                
                && w.Partitions.All(e => e.Key == Partition.Id || !e.Value)
                
            ).OrderBy(wi => wi.Id);
            if (!availableWiredInputs.Any())
            {
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.NoDevicesToAdd)));
                return;
            }

            // The picker receives the candidates and returns the chosen items. A null result means
            // the choice was cancelled, and nothing is changed.
            var parameters = await _navigationService.Navigate<IEnumerable<object>, IEnumerable<object>>(
                addDeviceViewModel, availableWiredInputs);
            if (parameters == null)
            {
                return;
            }
            // Every current assignment is cleared before the returned items are flagged, so the
            // picker's result replaces the previous set instead of adding to it.
            foreach (IInput o in _connectedWiredInputs)
            {
                o.Partitions[Partition.Id] = false;
            }

            if (parameters != null)
            {
                foreach (var o in parameters)
                {
                    // Returned items that are not IInput are skipped.
                    if (!(o is IInput wiredInput))
                    {
                        continue;
                    }
                    wiredInput.Partitions[Partition.Id] = true;
                    // PartitionInfo update
                    if (wiredInput is IPartitionDisplayer settingsDevice)
                    {
                        // PartitionInfo is rebuilt from the input's whole Partitions dictionary,
                        // so its value covers all partitions the input belongs to, not just this
                        // one.
                        settingsDevice.PartitionInfo = PartitionHelper.CreatePartitionInfo(wiredInput.Partitions);
                    }
                }
            }
            
            // The list is rebuilt from the updated flags first, and only then is
            // PartitionsChangedMessage published.
            UpdateConnectedWiredInputsDisplay();
            ConnectedDevicesGroupsChanged();
        }

        public async void RemoveWiredInputsCommand(object elements)
        {
            // Cast throws InvalidCastException if any selected element is not a
            // WiredInputTransmitterObservable.
            WiredInputTransmitterObservable[] wiredInputs = ((IEnumerable)elements).Cast<WiredInputTransmitterObservable>().ToArray();
            if (wiredInputs.Length == 0)
            {
                return;
            }
            
            var removeItemsDialogViewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
            // The confirmation dialog receives the number of selected inputs. A false result
            // leaves every assignment untouched.
            bool navigationResult = await _navigationService.Navigate<int, bool>(removeItemsDialogViewModel, wiredInputs.Length);
            if (!navigationResult)
            {
                return;
            }
            RemoveWiredInputs(wiredInputs);
        }

        /// <summary>
        /// Removes each input, then publishes a single PartitionsChangedMessage for the whole
        /// batch.
        /// </summary>
        public void RemoveWiredInputs(ICollection<WiredInputTransmitterObservable> wiredInputs)
        {
            foreach (var expander in wiredInputs)
            {
                // The static type of expander is WiredInputTransmitterObservable, so this resolves
                // to the single-input overload, not to the async overload that takes an object and
                // opens the confirmation dialog.
                RemoveWiredInputsCommand(expander);
            }
            ConnectedDevicesGroupsChanged();
        }

        /// <summary>
        /// Clears this partition's flag on the input and drops it from the displayed list. The
        /// Remove raises CollectionChanged, which re-raises the property change.
        /// </summary>
        public void RemoveWiredInputsCommand(WiredInputTransmitterObservable wiredInput)
        {
            short partitionId = Partition.Id;
            wiredInput.Partitions[partitionId] = false;
            ConnectedWiredInputs.Remove(wiredInput);
        }

        private void InitializeGroups()
        {
            // Order here sets the display order of the Details group and is also the order
            // SearchAssistant receives.
            GeneralOptionsGroup.Items = new List<ListItemModel>
            {
                _timeForExit, _timeForEntry, _armingInput
            };
        }

        private void AddActions()
        {
            // While the list is being rebuilt, setting ComboBoxItems and SelectedItem from code
            // would fire this action. The guard keeps those programmatic changes from overwriting
            // Partition.ArmingInput. Choosing the Resource.None entry, which is not an IInput,
            // clears the arming input.
            _armingInput.ChangeStateAction = () =>
            {
                if (_isUpdatingArmingInputList)
                {
                    return;
                }
                if (_armingInput.SelectedItem is IInput selectedArmingInput)
                {
                    Partition.ArmingInput = selectedArmingInput;
                    HasArmingInput = true;
                }
                else
                {
                    Partition.ArmingInput = null;
                    HasArmingInput = false;
                }
            };
        }

        /// <summary>
        /// Partition has to be set before the lists are rebuilt, because both read Partition.Id and
        /// UpdateArmingInputsList reads Partition.ArmingInput. HasArmingInput is set last, straight
        /// from the partition, because the change action is suppressed during the rebuild.
        /// </summary>
        public void Initialize(PartitionTransmitterObservable partition)
        {
            Support = _context.CurrentContext.Properties.Support;
            Partition = partition;

            var timeForExit = partition.TimeForExit;
            _timeForExit.LoadValueFrom(timeForExit, false);
            var timeForEntry = partition.TimeForEntry;
            _timeForEntry.LoadValueFrom(timeForEntry, false);
            UpdateArmingInputsList();
            UpdateConnectedWiredInputsDisplay();
            HasArmingInput = Partition.ArmingInput != null;
        }

        /// <summary>
        /// True only while UpdateArmingInputsList replaces the combo box content. It is checked by
        /// the arming input change action.
        /// </summary>
        private bool _isUpdatingArmingInputList;

        /// <summary>
        /// If no arming input is set, this partition's flag is first cleared on every wired input
        /// and the connected list is rebuilt. The candidates are then inputs that are not another
        /// partition's arming input (this partition's own is allowed), are not flagged true for any
        /// partition, and are not transmitter inputs with the KEYSWITCH_ALARM_SILENCE response
        /// type.
        /// </summary>
        private void UpdateArmingInputsList()
        {
            _isUpdatingArmingInputList = true;
            IInput currentlySelectedArmingInput = Partition.ArmingInput;
            if (currentlySelectedArmingInput == null)
            {
                // if no arming input was selected, unassign all inputs from this partition
                SetOnUnusedArmingInput();
                // update list of connected wired inputs
                UpdateConnectedWiredInputsDisplay();
            }
            IObservableDevice device = _context.ObservableDevice;
            IEnumerable<IInput> availableWiredInputs = device.WiredInputs.Where(w =>
                device.Partitions.All(p => p is PartitionTransmitterObservable partition &&
                                            (partition.ArmingInput == null || !partition.ArmingInput.Equals(w) || partition.Equals(Partition)) // exclude inputs already used as arming input in other partitions
                
                && w.Partitions.All(e => !e.Value) // exclude inputs already assigned to partitions
                && (!(w is ITransmitterWiredInput wiredInput) || wiredInput.ResponseType != InputResponseType.KEYSWITCH_ALARM_SILENCE)) // exclude keyswitches
                
            );

            // The Resource.None string is placed first, ahead of the candidates sorted by Id, so
            // the list is never empty.
            _armingInput.ComboBoxItems =
                new List<object> { Resource.None }.Concat(availableWiredInputs.OrderBy(wi => wi.Id)).ToList();
            // With no current arming input, the first item, the None entry, is selected.
            _armingInput.SelectedItem = currentlySelectedArmingInput ?? _armingInput.ComboBoxItems.First();
            _isUpdatingArmingInputList = false;
        }

        private void SetOnUnusedArmingInput()
        {
            // because there is no point to have 2 or more inputs online if they do the same job
            foreach (var wi in _context.ObservableDevice.WiredInputs)
            {
                // Runs over every wired input of the device, not only the ones currently listed as
                // connected.
                wi.Partitions[Partition.Id] = false;
            }
        }

        #region Search

        /// <summary>
        /// Registers the Details group under the partition's full display name, so matches found by
        /// the search are grouped by partition.
        /// </summary>
        public void Search(BaseViewModel sender, SearchMessage message, SearchedElementsGroup searchedElementGroup)
        {
            SearchAssistant.AddGroup(sender, _generalOptionsGroup, searchedElementGroup, message.SearchText,
                Partition.DisplayNameFull, this);
        }

        #endregion

        /// <summary>
        /// Devices that are not ITransmitterDevice are left unchanged. Each parameter is read from
        /// device.Config, changed only at index partitionId, and written back, so other partitions'
        /// values are kept.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            if (!(device is ITransmitterDevice transmitterDevice))
            {
                return;
            }
            short partitionId = _partition.Id;
            
            // The delay in seconds goes through SecondsToTenMiliseconds and is cast to uint before
            // being stored.
            var exitDelay = _timeForExit.SelectedValueInCustomValueType.Value;
            TransmitterPartitionArmingDelayExit exitDelayParam = _memoryMapService.GetDtaParam<TransmitterPartitionArmingDelayExit>(device.Config);
            exitDelayParam.Values[partitionId] = (uint)GaltaLio.Utils.Converters.SecondsToTenMiliseconds(exitDelay);
            _memoryMapService.SetDtaParam(device.Config, exitDelayParam);
            var entryDelay = _timeForEntry.SelectedValueInCustomValueType.Value;
            TransmitterPartitionArmingDelayEntry entryDelayParam = _memoryMapService.GetDtaParam<TransmitterPartitionArmingDelayEntry>(device.Config);
            entryDelayParam.Values[partitionId] = (uint)GaltaLio.Utils.Converters.SecondsToTenMiliseconds(entryDelay);
            _memoryMapService.SetDtaParam(device.Config, entryDelayParam);

            // arming input
            TransmitterPartitionsLogicParam logicParam = _memoryMapService.GetDtaParam<TransmitterPartitionsLogicParam>(device.Config);
            int inputNumber;
            if (_armingInput.SelectedItem is IInput selectedArmingInput)
            {
                // Input numbers are 1-based: Id + 1. When the device supports a tamper input and
                // the number equals the wired input count, 0 is stored instead. For example, with
                // 8 wired inputs, Id 7 gives 8, stored as 0, while Id 2 is stored as 3.
                int selectedArmingInputNumber = selectedArmingInput.Id + 1;
                inputNumber = Support.TamperInput && selectedArmingInputNumber == device.Counts.WiredInputs
                    ? 0
                    : selectedArmingInputNumber; // arming input number
            }
            else
            {
                // -1 is stored when the None entry or any other non-input item is selected.
                inputNumber = -1; // no arming input
            }
            logicParam.Partitions[partitionId].ArmingInputNumber = inputNumber;
            _memoryMapService.SetDtaParam(device.Config, logicParam);
            
            // assigned inputs to partition
            TransmitterPartitionInputs transmitterPartitionInputs = _memoryMapService.GetDtaParam<TransmitterPartitionInputs>(device.Config);
            // Every wired input of the device is written, so the stored flags for this partition
            // match the observable state exactly. Inputs are addressed by the same 1-based number,
            // Id + 1.
            foreach (var input in _context.ObservableDevice.WiredInputs)
            {
                bool isAssignedToPartition = input.Partitions[Partition.Id];
                transmitterPartitionInputs.SetInputAssignedToPartitiont(Partition.Id, input.Id + 1, isAssignedToPartition);
            }
            _memoryMapService.SetDtaParam(device.Config, transmitterPartitionInputs);
            
            // The record is built with the same inputNumber written above (-1, 0 or 1-based). It
            // is appended, not replaced, so each call adds one entry to the device's Partitions.
            var partitionInfo = PartitionFactory.GetTransmitterPartition(_partition, inputNumber);
            // add partition to device
            transmitterDevice.Partitions.Add(partitionInfo);
        }

        public void ConnectedDevicesGroupsChanged()
        {
            // Tells listeners that partition assignments changed, so other views can refresh.
            _messenger.Publish(new PartitionsChangedMessage(this));
        }

        /// <summary>
        /// A null argument is ignored. Otherwise the left menu is asked to open the inputs and
        /// outputs section with this input as the item to show.
        /// </summary>
        public void NavigateConnectedDeviceCommand(object wiredInput)
        {
            if (wiredInput == null)
            {
                return;
            }
            _messenger.Publish(new LeftMenuSelectMessage(this, MenuItemType.InputsOutputs, wiredInput));
        }
    }
}
