/*
 * Edits one partition of a CPX device configuration. List-item models bound to the view show the
 * partition's fields, and their change actions write edits back into the observable partition.
 * UpdateContext copies the values into the device memory map. Initialize must run with the
 * partition before the view appears, because it loads Support and the item values. ViewAppearing
 * then rebuilds the free partition numbers and the list of inputs and outputs flagged for this
 * partition. The add and remove commands flip those per-partition flags on devices, rebuild the
 * list and publish PartitionsChangedMessage.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using BrabeTia.MvvmApp.Extensions;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext.PropertyWatcher;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Partitions;
using GaltaLio.Domain.Types.CpxCategoryTypes;
using GaltaLio.Factories;
using GaltaLio.Interfaces;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.RemoveMessages;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels.Devices.Keypads;
using VALNOTEC.Config.Two.Core.Utils;
using MvvmCross.ViewModels;
using MvvmCross.IoC;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Connector exposes the edited partition to smart rules, and UpdateContext is the
    /// IContextUpdater hook that writes the partition into a device.
    /// </summary>
    public class PartitionViewModel: BaseViewModel, IContextUpdater, IHasConnectedDevicesViewModel,
        ISmartRuleConnector<IPartition>
    {
        /// <summary>
        /// The two groups are what the view lists; InitializeGroups fills their Items, and Search
        /// only looks through the general options group.
        /// </summary>
        private GroupListItemModel _generalOptionsGroup = new GroupListItemModel { Text = Resource.Details };
        private GroupListItemModel _soundSignallingGroup = new GroupListItemModel { Text = Resource.SignalWithSound };
        public GroupListItemModel GeneralOptionsGroup
        {
            get => _generalOptionsGroup;
            set => SetProperty(ref _generalOptionsGroup, value);
        }
        public GroupListItemModel SoundSignallingGroup
        {
            get => _soundSignallingGroup;
            set => SetProperty(ref _soundSignallingGroup, value);
        }
        private readonly TextListItemModel _name = new TextListItemModel(15)
        {
            Text = Resource.Name
        };
        /// <summary>
        /// Items are 1-based partition numbers built by UpdatePartitionNumberList, while
        /// Partition.Id is 0-based; a selection change runs UpdatePartitionNumber.
        /// </summary>
        private readonly ComboBoxListItemModel _partitionNumber = new ComboBoxListItemModel
        {
            Text = Resource.PartitionNumber
        };
        private readonly CheckableListItemModel _default = new CheckableListItemModel
        {
            Text = Resource.ForNewDevicesAndUsers
        };
        private readonly CheckableListItemModel _soundSignallingOfTimeForEntry = new CheckableListItemModel
        {
            Text = Resource.TimeToDisarm
        };
        private readonly CheckableListItemModel _soundSignallingOfTimeForExit = new CheckableListItemModel
        {
            Text = Resource.ArmingDelayTimeForExitCount
        };
        /// <summary>
        /// Exit delay choices, read back in seconds through SelectedValueInCustomValueType; the
        /// CUSTOM entry comes with a numeric selector bounded to 0–1000 seconds.
        /// </summary>
        private readonly ComboBoxTimeItemModel _timeForExit = new ComboBoxTimeItemModel
        {
            Text = Resource.ArmingDelayTimeForExit,
            ComboBoxItems = new List<object>
            {
                TimeElement.MS_15,
                TimeElement.SEC_1, TimeElement.SEC_5, TimeElement.SEC_10,
                TimeElement.SEC_30, TimeElement.SEC_45,
                TimeElement.MIN_1, TimeElement.MIN_3, TimeElement.MIN_4,
                TimeElement.MIN_5, TimeElement.MIN_10, TimeElement.MIN_15,
                TimeElement.MIN_20, TimeElement.CUSTOM
            },
            CustomValueSelector = new NumericListItemModel
            {
                Text = Resource.ArmingDelayTimeForExit,
                Min = 0,
                Max = 1000,
                Sufix = Resource.UnitSecondSufix
            },
            CustomValueType = TimeValue.TimeType.SEC
        };
        /// <summary>
        /// Unlike the exit delay, the alarm duration offers no CUSTOM entry and no custom selector,
        /// so only the listed times can be picked.
        /// </summary>
        private readonly ComboBoxTimeItemModel _alarmTime = new ComboBoxTimeItemModel()
        {
            Text = Resource.AlarmDuration,
            ComboBoxItems = new List<object>
            {
                TimeElement.MS_15,
                TimeElement.MS_250,
                TimeElement.MS_500,
                TimeElement.SEC_1,
                TimeElement.SEC_2,
                TimeElement.SEC_5,
                TimeElement.SEC_10,
                TimeElement.SEC_30,
                TimeElement.SEC_45,
                TimeElement.MIN_1,
                TimeElement.MIN_1_SEC_30,
                TimeElement.MIN_2
            },
            CustomValueType = TimeValue.TimeType.SEC
        };
        private readonly CheckableListItemModel _isAutoArming = new CheckableListItemModel
        {
            Text = Resource.AutoArming
        };
        /// <summary>
        /// Starts hidden and sits as a child of _isAutoArming (see InitializeGroups); it has no
        /// change action, so UpdateContext reads its Time directly.
        /// </summary>
        private readonly TimeListItemModel _autoArming = new TimeListItemModel
        {
            Text = Resource.AutoArmingTime,
            IsVisible = false,
            WithSeconds = false
        };
        private readonly CheckableListItemModel _isAutoDisarming = new CheckableListItemModel
        {
            Text = Resource.AutoDisarming
        };
        private readonly TimeListItemModel _autoDisarming = new TimeListItemModel
        {
            Text = Resource.AutoDisarmingTime,
            IsVisible = false,
            WithSeconds = false
        };
        /// <summary>
        /// Replaced by Initialize; the constructor sets an empty instance so Title and Connector
        /// have something to read before then.
        /// </summary>
        private CpxPartitionObservable _partition;

        public CpxPartitionObservable Partition
        {
            get => _partition;
            set => SetProperty(ref _partition, value);
        }

        private ObservableCollection<object> _connectedDevicesViewModels;

        public ObservableCollection<object> ConnectedDevicesViewModels
        {
            get => _connectedDevicesViewModels;
            set => SetProperty(ref _connectedDevicesViewModels, value);
        }
        
        public IPartition Connector => Partition;
        public override string Title => Partition.DisplayNameFull;

        private DeviceSupportedProperties _support;
        public DeviceSupportedProperties Support
        {
            get => _support;
            set => SetProperty(ref _support, value);
        }

        private readonly IMemoryMapService _memoryMapService;
        private readonly GaltaLio.DataContext.IDataContext _context;

        /// <summary>
        /// Deferred LINQ queries assigned in UpdateConnectedDevicesDisplay and re-evaluated on each
        /// enumeration; AddDeviceCommand depends on them, so the view must have appeared first.
        /// </summary>
        private IEnumerable<IInput> _inputDevices;
        private IEnumerable<IOutput> _outputDevices;
        private IEnumerable<IInput> _connectedInputs;
        private IEnumerable<IOutput> _connectedOutputs;
        
        public PartitionViewModel(IMemoryMapService memoryMapService,
            GaltaLio.DataContext.IDataContext context)
        {
            _memoryMapService = memoryMapService;
            _context = context;
            InitializeGroups();
            AddActions();
            // Placeholder until Initialize supplies the real partition.
            Partition = new CpxPartitionObservable();

            ConnectedDevicesViewModels = new ObservableCollection<object>();
            // Any add, remove or clear on the collection re-raises PropertyChanged for the
            // property itself so bindings refresh.
            ConnectedDevicesViewModels.CollectionChanged += ConnectedDevicesViewModels_CollectionChanged;
        }

        private void ConnectedDevicesViewModels_CollectionChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            RaisePropertyChanged(() => ConnectedDevicesViewModels);
        }

        public void Search(BaseViewModel sender, SearchMessage message,
            SearchedElementsGroup searchedElementGroup)
        {
            SearchAssistant.AddGroup(sender, _generalOptionsGroup, searchedElementGroup, message.SearchText, Partition.DisplayNameFull, this);
        }

        public override void ViewAppearing()
        {
            UpdatePartitionNumberList();
            UpdateConnectedDevicesDisplay();
        }

        /// <summary>
        /// Rebuilds the connected list from the current device state; it runs on every
        /// ViewAppearing and after devices are added.
        /// </summary>
        private void UpdateConnectedDevicesDisplay()
        {
            ConnectedDevicesViewModels.Clear();
            var od = _context.ObservableDevice;
            _inputDevices = od.WiredInputs.Concat(od.WirelessInputs);
            _outputDevices = od.WiredOutputs.Concat(od.WirelessOutputs);
            // A device counts as connected only when its Partitions map has this partition's id
            // and the value stored there is true.
            _connectedInputs = _inputDevices.Where(wi => wi.Partitions.ContainsKey(Partition.Id)).Where(wi => wi.Partitions[Partition.Id]);
            _connectedOutputs = _outputDevices.Where(wi => wi.Partitions.ContainsKey(Partition.Id)).Where(wi => wi.Partitions[Partition.Id]);

            // Two sorted lists make the result show inputs (and zone-capable wireless sirens)
            // ordered by key first, then outputs ordered by key; for example, inputs with ids 3
            // and 1 and a wired output with id 0 appear as 1, 3, then output 0.
            var connectedDevices = new SortedList<int, object>();
            var connectedOutputs = new SortedList<int, object>();
            foreach (var input in _connectedInputs)
            {
                connectedDevices.Add(input.Id, input);
            }
            foreach (var output in _connectedOutputs)
            {
                try
                {
                    if (output is ICpxWirelessOutput wo)
                    {
                        // With WirelessSirenWithZones the siren is keyed by its wireless device
                        // number and listed among the inputs; otherwise it is keyed by the panel's
                        // output number and listed among the outputs.
                        if (_support.WirelessSirenWithZones)
                        {
                            connectedDevices.Add((int)wo.WirelessDevice.Number, output);
                        }
                        else
                        {
                            if (_context.CurrentContext is ICpxDevice cpxDevice)
                            {
                                connectedOutputs.Add(cpxDevice.WirelessOutputIdToNumber(wo.Id), output);
                            }
                        }
                    }
                    else
                    {
                        connectedOutputs.Add(output.Id, output);
                    }
                }
                catch (Exception e)
                {
                    // SortedList.Add throws on a duplicate key; for outputs this is caught here,
                    // so the output is just logged and left out of the list.
                    _logger.Error(e, $"Cannot add output: {output}");
                }
            }

            var fullList = connectedDevices.Values.Concat(connectedOutputs.Values);
            // A new collection replaces the old one, so the change handler must be attached again;
            // SetProperty raises the property change.
            ConnectedDevicesViewModels = new ObservableCollection<object>(fullList);
            ConnectedDevicesViewModels.CollectionChanged += ConnectedDevicesViewModels_CollectionChanged;
            UpdateConnectedDevicesGroups();
        }

        private void UpdateConnectedDevicesGroups()
        {
            // Every item must implement IGroupedModel or the Cast throws; the distinct group ids
            // present are handed to each item's new ModelGroup.
            var groupIds = ConnectedDevicesViewModels.Cast<IGroupedModel>()
                .Select(d => d.Group.GroupId).Distinct();
            for (int i = 0; i < ConnectedDevicesViewModels.Count; i++)
            {
                IGroupedModel model = ConnectedDevicesViewModels[i] as IGroupedModel;
                model.Group = new ModelGroup(model.Group.GroupId, model.Group.GroupTitle, groupIds);
            }
        }

        /// <summary>
        /// Builds the candidates from all devices, whether connected or not. Keying matches the
        /// display, except that wireless outputs use Id plus OutputNumberOffset. The returned
        /// selection then replaces the current connected set instead of adding to it.
        /// </summary>
        public async void AddDeviceCommand()
        {
            var inputs = new SortedList<int, object>();
            var outputs = new SortedList<int, object>();
            foreach (var input in _inputDevices)
            {
                inputs.Add(input.Id, input);
            }
            foreach (var output in _outputDevices)
            {
                if (output is ICpxWirelessOutput wo)
                {
                    if (_support.WirelessSirenWithZones)
                    {
                        inputs.Add((int)wo.WirelessDevice.Number, output);
                    }
                    else
                    {
                        outputs.Add(wo.Id + wo.OutputNumberOffset, output);
                    }
                }
                else
                {
                    // Wired CPX outputs of the DoorbellOutput or SimpleOutput type are never
                    // offered; outputs that are not ICpxOutput are always offered.
                    if (!(output is ICpxOutput o) || (o.Type != OutputType.DoorbellOutput && o.Type != OutputType.SimpleOutput))
                    {
                        outputs.Add(output.Id, output);
                    }
                }
            }

            var sortedDevicesToAdd = inputs.Values.Concat(outputs.Values);
            if (!sortedDevicesToAdd.Any())
            {
                _messenger.Publish(new SnackBarMessage(this, 
                    SnackBarMessageFactory.AlertMessage(Resource.NoDevicesToAdd)));
                return;
            }
            // CallerPartition must be set before navigating so the dialog knows which partition it
            // is serving.
            var modeObservable = MvvmCross.Mvx.IoCProvider.IoCConstruct<AddDeviceToPartitionViewModel>();
            modeObservable.CallerPartition = Partition;
            var returnSelectedItems =
                await _navigationService.Navigate<IEnumerable<object>, IEnumerable<object>>(
                    modeObservable, sortedDevicesToAdd);
            // A null result means the dialog was dismissed, and nothing is changed.
            if (returnSelectedItems == null)
            {
                return;
            }

            // The deferred query is evaluated here, so it yields the devices connected before the
            // selection is applied; each is detached, and wireless keypads get Resync 0xFF, the
            // value also used when a keypad is removed.
            foreach (var input in _connectedInputs)
            {
                input.Partitions[Partition.Id] = false;
                
                if (input is IWirelessKeypad wkeypad)
                {
                    wkeypad.WirelessDevice.KeeloqCounter.Resync = 0xFF;
                }
            }

            foreach (var output in _connectedOutputs)
            {
                // Doorbell outputs keep their connection, since they were never offered in the
                // dialog and could not be reselected.
                if (output is ICpxOutput o && o.Type == OutputType.DoorbellOutput)
                    continue;
                output.Partitions[Partition.Id] = false;
            }


            foreach (var deviceViewModel in returnSelectedItems)
            {
                if (deviceViewModel is IInput input)
                {
                    if (input is IWirelessKeypad wkeypad)
                    {
                        // только к одному разделу
                        foreach (var partition in input.Partitions.Keys.ToArray())
                        {
                            input.Partitions[partition] = false;
                        }
                        // After the keypad is detached from every other partition, Resync takes
                        // this partition's id. For example, a keypad picked for Id 2 ends with
                        // only Partitions[2] true and Resync 2.
                        wkeypad.WirelessDevice.KeeloqCounter.Resync = (ushort)Partition.Id;
                    }
                    
                    input.Partitions[Partition.Id] = true;
                    // PartitionInfo is rebuilt from the updated map so the device shows its new
                    // partition membership.
                    if (input is IPartitionDisplayer iPartitionDisplayer)
                    {
                        iPartitionDisplayer.PartitionInfo = 
                            PartitionHelper.CreatePartitionInfo(input.Partitions);
                    }
                }
                
                if (deviceViewModel is IOutput output)
                {
                    output.Partitions[Partition.Id] = true;
                    if (output is IPartitionDisplayer iPartitionDisplayer)
                    {
                        iPartitionDisplayer.PartitionInfo = 
                            PartitionHelper.CreatePartitionInfo(output.Partitions);
                    }
                }
            }
            // The list is rebuilt before the message is published, so listeners see the new flags.
            UpdateConnectedDevicesDisplay();
            ConnectedDevicesGroupsChanged();
        }
        
        /// <summary>
        /// elements is the view's current selection as a non-generic IEnumerable. A confirmation
        /// dialog gets the count, and a false result aborts. An empty selection skips the dialog
        /// and removes nothing.
        /// </summary>
        public async void RemoveDevicesCommand(object elements)
        {
            var modelsCollection = ((IEnumerable) elements).Cast<object>().ToArray();
            var previousUsedGroupIds = ConnectedDevicesViewModels.Cast<IGroupedModel>() 
                .Select(d => d.Group.GroupId).Distinct().ToArray();
            if (modelsCollection.Length > 0)
            {
                var viewModel = MvvmCross.Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
                var ret = await _navigationService.Navigate<int, bool>(viewModel, modelsCollection.Length);
                if (!ret)
                {
                    return;
                }

                RemoveDevices(modelsCollection);
            }
            var actualGroupIds = ConnectedDevicesViewModels.Cast<IGroupedModel>()
                .Select(d => d.Group.GroupId).Distinct().ToArray();
            // Sends one more PartitionsChangedMessage when Functions.DifferenceWith reports a
            // difference between the group ids before and after; RemoveDevices has already sent
            // one.
            if (Functions.DifferenceWith(previousUsedGroupIds, actualGroupIds).Any())
            {
                ConnectedDevicesGroupsChanged();
            }
        }

        /// <summary>
        /// Removes without asking for confirmation, then always publishes PartitionsChangedMessage
        /// once after the whole batch.
        /// </summary>
        public void RemoveDevices(object[] modelsCollection)
        {
            foreach (var element in modelsCollection)
            {
                RemoveDeviceCommand(element);
            }
            
            ConnectedDevicesGroupsChanged();
        }

        /// <summary>
        /// The type checks are separate ifs, so an object matching several observable types passes
        /// through each branch. An item matching none is still dropped from the list, just with no
        /// flag cleared.
        /// </summary>
        public void RemoveDeviceCommand(object deviceViewModel)
        {
            var partitionId = Partition.Id;
            if (deviceViewModel is CpxWiredInputObservable wi)
            {
                wi.Partitions[partitionId] = false;
            }
            if (deviceViewModel is CpxWiredOutputObservable wo)
            {
                // Wired doorbell outputs are refused with a snack bar and stay in the list and the
                // partition.
                if (wo.Type == OutputType.DoorbellOutput)
                {
                    _messenger.Publish(new SnackBarMessage(this, 
                        SnackBarMessageFactory.AlertMessage(Resource.RemotelyControlledOutputsCannotBeRemoved)));
                    return;
                }
                wo.Partitions[partitionId] = false;
            }
            if (deviceViewModel is WirelessInputObservable wii)
            {
                wii.Partitions[partitionId] = false;
            }
            if (deviceViewModel is CpxWirelessOutputObservable cwo)
            {
                cwo.Partitions[partitionId] = false;
            }
            if (deviceViewModel is WirelessKeypadObservable kp)
            {
                // KP4W keypads are refused the same way; other wireless keypads are unlinked and
                // their Resync reset to 0xFF, matching AddDeviceCommand.
                if (kp is KP4WObservable)
                {
                    _messenger.Publish(new SnackBarMessage(this, 
                        SnackBarMessageFactory.AlertMessage(Resource.KP4WKeypadCannotBeRemoved)));
                    return;
                }
                kp.Partitions[partitionId] = false;
                kp.WirelessDevice.KeeloqCounter.Resync = 0xFF;
            }
            ConnectedDevicesViewModels.Remove(deviceViewModel);
        }

        /// <summary>
        /// The partition is not removed here; the message carries it with a callback that closes
        /// this view, for the receiver to run.
        /// </summary>
        public void Remove()
        {
            _messenger.Publish(new RemovePartitionMessage(
                this, Partition, async () =>
                {
                    await CloseCommand();
                }));
        }

        /// <summary>
        /// The auto-arming and auto-disarming times are nested under their checkboxes; list order
        /// here is the order the items are grouped in.
        /// </summary>
        private void InitializeGroups()
        {
            _isAutoArming.Items = new List<ListItemModel>
            {
                _autoArming
            };
            _isAutoDisarming.Items = new List<ListItemModel>
            {
                _autoDisarming
            };
            GeneralOptionsGroup.Items = new List<ListItemModel>
            {
                _name, _partitionNumber, _default,
                _timeForExit, _alarmTime,
                _isAutoArming, _isAutoDisarming
            };

            SoundSignallingGroup.Items = new List<ListItemModel>
            {
                _soundSignallingOfTimeForEntry,
                _soundSignallingOfTimeForExit
            };
        }

        /// <summary>
        /// Selecting a connected device opens it under the zones-and-devices menu; a null element
        /// is ignored.
        /// </summary>
        public void NavigateConnectedDeviceCommand(object element)
        {
            if (element == null)
            {
                return;
            }
            _messenger.Publish(new LeftMenuSelectMessage(this, MenuItemType.ZonesAndDevices, element));
        }

        /// <summary>
        /// Raised only when the chosen number actually changes Partition.Id.
        /// </summary>
        public event Action PartitionNumberUpdated;
        private void UpdatePartitionNumber()
        {
            // Nothing happens while the list is empty or no number is selected, which is the case
            // while UpdatePartitionNumberList is assigning items.
            if (_partitionNumber.ComboBoxItems.Count == 0 || _partitionNumber.SelectedItem == null)
            {
                return;
            }
            
            // The combo shows 1-based numbers: selecting 3 sets Id 2 and makes the name hint the
            // default name for partition 2.
            short activeNumber = (short)((int)_partitionNumber.SelectedItem - 1);
            if (Partition.Id != activeNumber)
            {
                Partition.Id = activeNumber;
                _name.Hint = CpxPartition.GetDefaultName(activeNumber);
                PartitionNumberUpdated?.Invoke();
            }
        }

        /// <summary>
        /// Offers every id from 0 to Counts.Partitions - 1 that no other partition uses, plus this
        /// partition's own id. With a count of 4 and partitions at ids 0, 1 and 2, where this one
        /// is 1, the list is 2 and 4.
        /// </summary>
        private void UpdatePartitionNumberList()
        {
            var od = _context.ObservableDevice;
            var count = od.Counts.Partitions;
            var list = new List<object>(count);
            for (int i = 0; i < count; i++)
            {
                if (od.Partitions.All(p => p.Id != i) || Partition.Id == i)
                {
                    list.Add(i + 1);
                }
            }
            
            // The handler is detached while the items are replaced so that swap cannot run
            // UpdatePartitionNumber. The -= then += pair also keeps repeated ViewAppearing calls
            // from stacking the handler.
            _partitionNumber.ChangeStateAction -= UpdatePartitionNumber;
            _partitionNumber.ComboBoxItems = list;
            _partitionNumber.ChangeStateAction += UpdatePartitionNumber;
            // Selects the entry equal to Partition.Number; if it is not in the list, SelectedItem
            // becomes null.
            _partitionNumber.SelectedItem = _partitionNumber.ComboBoxItems.FirstOrDefault(o => (int) o == Partition.Number);
        }

        /// <summary>
        /// Actions are assigned with =, so calling this again in Initialize replaces them instead
        /// of stacking; the auto-arming items get none and are read in UpdateContext.
        /// </summary>
        private void AddActions()
        {
            _name.ChangeStateAction = () => Partition.Name = _name.Value;
            _default.ChangeStateAction = () => Partition.IsDefault = _default.Checked;
            // Seconds from the combo are truncated to short for the observable partition.
            _timeForExit.ChangeStateAction = () => Partition.TimeForExit = (short)_timeForExit.SelectedValueInCustomValueType.Value;
            _alarmTime.ChangeStateAction = () => Partition.AlarmTime = (short)_alarmTime.SelectedValueInCustomValueType.Value;
            _soundSignallingOfTimeForExit.ChangeStateAction = () =>
                Partition.IsSoundSignallingOfTimeForExit = _soundSignallingOfTimeForExit.Checked;
            _soundSignallingOfTimeForEntry.ChangeStateAction = () =>
                Partition.IsSoundSignallingOfTimeForEntry = _soundSignallingOfTimeForEntry.Checked;
        }

        /// <summary>
        /// Loads Support from the current context, which the connected-device methods and
        /// UpdateContext rely on. It then fills every item from the partition before the change
        /// actions are reassigned.
        /// </summary>
        public void Initialize(CpxPartitionObservable partition)
        {
            Support = _context.CurrentContext.Properties.Support;
            Partition = partition;
            _name.Value = partition.Name;
            _name.Hint = CpxPartition.GetDefaultName(partition.Id);
            _default.Checked = partition.IsDefault;

            _soundSignallingOfTimeForEntry.Checked = partition.IsSoundSignallingOfTimeForEntry;
            _soundSignallingOfTimeForExit.Checked = partition.IsSoundSignallingOfTimeForExit;

            short timeForExit = partition.TimeForExit;
            _timeForExit.LoadValueFrom(timeForExit, false);
            short alarmTime = partition.AlarmTime;
            _alarmTime.LoadValueFrom(alarmTime, true);
            AddActions();
            
            // Auto arming
            _isAutoArming.IsVisible = Support.PartitionAutoArming;
            _isAutoDisarming.IsVisible = Support.PartitionAutoArming;
            _isAutoArming.Checked = partition.IsAutoArmingTime;
            // The time picker needs a DateTime, so the stored time of day is added to today's
            // date; UpdateContext takes TimeOfDay back out.
            _autoArming.Time = DateTime.Today + partition.AutoArmingTime;
            _isAutoDisarming.Checked = partition.IsAutoDisarmingTime;
            _autoDisarming.Time = DateTime.Today + partition.AutoDisarmingTime;
        }

        /// <summary>
        /// Acts only on ICpxDevice and ignores validates. Each memory-map parameter for this
        /// partition id is read, changed and written back, so fields this view does not edit keep
        /// their values.
        /// </summary>
        public void UpdateContext(GaltaLio.Domain.Device.IDevice device, bool validates = true)
        {
            if (!(device is ICpxDevice context))
            {
                return;
            }

            var partitionId = _partition.Id;
            
            var name = _memoryMapService.GetParam<CpxPartitionName>(device.Config, partitionId);
            name.Value = _name.Value;
            _memoryMapService.SetParam(device.Config, name);
            
            var cpxPartitionOption = _memoryMapService.GetParam<CpxPartitionOptions>(device.Config, partitionId);
            // The stored flags are inverted: a checked sound-signalling box writes
            // IsNotSoundSignaling... as false.
            cpxPartitionOption.IsNotSoundSignalingOfTimeForEntry = !_soundSignallingOfTimeForEntry.Checked;
            cpxPartitionOption.IsNotSoundSignalingOfTimeForExit = !_soundSignallingOfTimeForExit.Checked;
            cpxPartitionOption.IsDefault = _default.Checked;
            // Writing the partition always marks it enabled in the configuration.
            cpxPartitionOption.IsDisable = false;
            _memoryMapService.SetParam(device.Config, cpxPartitionOption);

            var timeForExit = _timeForExit.SelectedValueInCustomValueType.Value;
            var cpxPartitionTimeForExit = _memoryMapService.GetParam<CpxPartitionTimeForExit>(device.Config, partitionId);
            // The time in seconds goes through Converters.SecondsToTenMiliseconds before being
            // stored as the parameter's uint value; the alarm time below is handled the same way.
            cpxPartitionTimeForExit.Value = (uint) Converters.SecondsToTenMiliseconds(timeForExit);
            _memoryMapService.SetParam(device.Config, cpxPartitionTimeForExit);

            var alarmTime = _alarmTime.SelectedValueInCustomValueType.Value;
            var cpxPartitionAlarmTime = _memoryMapService.GetParam<CpxPartitionAlarmTime>(device.Config, partitionId);
            cpxPartitionAlarmTime.Value = (uint) Converters.SecondsToTenMiliseconds(alarmTime);
            _memoryMapService.SetParam(device.Config, cpxPartitionAlarmTime);

            // The auto timers are written only when the device supports them, which matches when
            // their items are shown.
            if (Support.PartitionAutoArming)
            {
                var cpxPartitionAutoArmimgTimer = _memoryMapService.GetParam<CpxPartitionAutoArmimgTimer>(device.Config, partitionId);
                cpxPartitionAutoArmimgTimer.Time = _autoArming.Time.TimeOfDay;
                cpxPartitionAutoArmimgTimer.IsEnable = _isAutoArming.Checked;
                _memoryMapService.SetParam(device.Config, cpxPartitionAutoArmimgTimer);
                
                var cpxPartitionAutoDisarmingTimer = _memoryMapService.GetParam<CpxPartitionAutoDisarmingTimer>(device.Config, partitionId);
                cpxPartitionAutoDisarmingTimer.Time = _autoDisarming.Time.TimeOfDay;
                cpxPartitionAutoDisarmingTimer.IsEnable = _isAutoDisarming.Checked;
                _memoryMapService.SetParam(device.Config, cpxPartitionAutoDisarmingTimer);
            }

            // The domain partition built from the observable one is added to the device's
            // partition collection after its parameters are written.
            var partition = PartitionFactory.GetPartition(_partition);
            context.Partitions.Add(partition);
        }
        
        /// <summary>
        /// Lets other views know this partition's set of connected devices or their groups may have
        /// changed.
        /// </summary>
        public void ConnectedDevicesGroupsChanged()
        {
            _messenger.Publish(new PartitionsChangedMessage(this));
        }
    }
}
