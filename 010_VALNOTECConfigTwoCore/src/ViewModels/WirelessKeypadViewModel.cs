/*
 * Edits one wireless keypad zone. It builds list items for name, zone number, response type, lock
 * flag and single partition, copies the keypad's state into them in Initialize, and writes edits
 * back to the WirelessKeypadObservable through ChangeStateAction handlers. Partitions work in one
 * of two modes: with multi-partition support every partition checkbox is forced on and read-only,
 * otherwise one partition is picked from a combo box whose first entry is "None". UpdateContext
 * then turns the keypad into memory-map parameters and SNAP sections and adds the resulting
 * WirelessInput to the target device. Initialize has to run before ViewAppearing, Search or any
 * handler, because they all read Input, which is unset until then.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Input;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.Partitions;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Factories;
using GaltaLio.Interfaces;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Tree;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.RemoveMessages;
using VALNOTEC.Config.Two.Core.Models.ListModels;
using VALNOTEC.Config.Two.Core.ObservableDevice;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.Utils;
using MvvmCross.Commands;
using GaltaLio.Services;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using MvvmCross;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class WirelessKeypadViewModel : DeviceWithPartitionsViewModel, IOrderedViewModel<uint>, IGroupedModel, IInitializableViewModel<WirelessKeypadObservable>, ISmartRuleConnector<IInput>, ISearchViewModel, IContextUpdater
    {
        #region Properties
        private GroupListItemModel _generalOptionsGroup;
        public GroupListItemModel GeneralOptionsGroup
        {
            get => _generalOptionsGroup;
            set => SetProperty(ref _generalOptionsGroup, value);
        }

        private WirelessKeypadObservable _input;
        public WirelessKeypadObservable Input
        {
            get => _input;
            set => SetProperty(ref _input, value);
        }

        /// <summary>
        /// Partitions and PartitionsInfo pass straight through to Input, so the base class's
        /// partition logic reads and writes the keypad's own data.
        /// </summary>
        public override IDictionary<short, bool> Partitions => Input.Partitions;
        public override IList<ListItemPartitionModel> PartitionsInfo
        {
            get => Input.PartitionInfo;
            set => Input.PartitionInfo = value;
        }

        /// <summary>
        /// The title always comes from the keypad's display name, so the setter discards any value.
        /// </summary>
        public override string Title
        {
            get => Input.DisplayNameWithNumber;
            set { }
        }

        public IInput Connector => Input;
        #endregion

        #region UI controls
        private readonly TextListItemModel _name;
        private readonly ComboBoxListItemModel _zoneNumber;
        private readonly ComboBoxListItemModel _responseType;
        private readonly CheckableListItemModel _isLocked;
        private readonly ComboBoxListItemModel _partition;
        #endregion

        #region Services
        private readonly IMemoryMapService _memoryMapService;
        #endregion

        public WirelessKeypadViewModel(IMemoryMapService memoryMapService, GaltaLio.DataContext.IDataContext context) : base(context)
        {
            _memoryMapService = memoryMapService;
            _generalOptionsGroup = new GroupListItemModel { Text = Resource.Details };
            _name = new TextListItemModel(31) { Text = Resource.Name };
            _zoneNumber = new ComboBoxListItemModel { Text = Resource.ZoneNumber };
            // The combo holds every InputResponseType value boxed as object, which is why
            // Initialize and the response handler cast entries back to the enum before comparing.
            _responseType = new ComboBoxListItemModel { Text = Resource.ResponseTypeZone, ComboBoxItems = Enum.GetValues(typeof(InputResponseType)).Cast<object>().ToList() };
            // Hidden until the Locked response type is chosen, at which point the response handler
            // shows it.
            _isLocked = new CheckableListItemModel { Text = Resource.Locked, IsVisible = false };
            _partition = new ComboBoxListItemModel { Text = Resource.Partition };
            Group = new ModelGroup { GroupId = (long)GroupType.DevicesWithZones, GroupTitle = Functions.EnumDescriptionToString(GroupType.DevicesWithZones) };

            InitializeGroups();
            AddActions();
            // The subscription token is kept in _subscriptionTokens, and the handler reacts to
            // partition changes made elsewhere.
            _subscriptionTokens.Add(_messenger.Subscribe<PartitionsChangedMessage>(PartitionsChanged, MvvmCross.Plugin.Messenger.MvxReference.Strong));
        }


        /// <summary>
        /// The sort key is the wireless device number, which UpdateZoneNumber changes before
        /// raising Reorder.
        /// </summary>
        public uint OrderKey => Input.WirelessDevice.Number;
        public event Action Reorder;
        public ModelGroup Group { get; set; }
        /// <summary>
        /// The general options group is always searchable, the partitions group only in
        /// multi-partition mode, and the serial number is added as its own element under Details.
        /// </summary>
        public void Search(BaseViewModel sender, SearchMessage message, SearchedElementsGroup searchedElementGroup)
        {
            SearchAssistant.AddGroup(sender, _generalOptionsGroup, searchedElementGroup, message.SearchText, Input.DisplayName, this);
            if (Input.SupportMultiPartitions)
            {
                SearchAssistant.AddGroup(sender, _partitionsGroup, searchedElementGroup, message.SearchText, Input.DisplayName, this);
            }

            SearchAssistant.AddSearchElement(sender, Resource.Details, Resource.SerialNumber + ": " + Input.WirelessDevice.SerialNumberReadable, searchedElementGroup,
                message.SearchText, Input.DisplayName, this);
        }

        /// <summary>
        /// Partitions and the free-zone list are rebuilt on every appearance, so they reflect the
        /// zones other devices hold at that moment.
        /// </summary>
        public override void ViewAppearing()
        {
            if (Input.SupportMultiPartitions)
            {
                RefreshPartitions_Multi();
            }
            else
            {
                RefreshPartitions_Single();
            }
            UpdateZoneNumberList();
        }

        #region Initialization
        public void Initialize(WirelessKeypadObservable input)
        {
            if (input == null)
            {
                return;
            }
            Input = input;

            Input.ResponseType = input.ResponseType;
            // Permanent interlocking is shown as the Locked combo entry rather than the stored
            // response type.
            if (input.IsInterlockingPermanent)
            {
                _responseType.SelectedItem = InputResponseType.Locked;
            }
            else
            {
                // If the stored response type matches no entry, the first enum value is selected
                // instead.
                object response = _responseType.ComboBoxItems.SingleOrDefault(e => (InputResponseType)e == input.ResponseType);
                if (response == null)
                {
                    response = _responseType.ComboBoxItems.First();
                }
                _responseType.SelectedItem = response;
            }

            _name.Value = input.Name;
            _name.Hint = input.WirelessDevice.ToString();

            // In multi-partition mode the single-partition combo is removed and the partitions
            // group is shown in its place.
            PartitionGroupIsVisible = Input.SupportMultiPartitions;
            if (Input.SupportMultiPartitions)
            {
                GeneralOptionsGroup.Items.Remove(_partition);
                RefreshPartitions_Multi();
            }
            else
            {
                RefreshPartitions_Single();
            }
        }

        private void InitializeGroups()
        {
            // The list order is the display order of the general options.
            GeneralOptionsGroup.Items = new List<ListItemModel>
            {
                _name,
                _zoneNumber,
                _responseType,
                _isLocked,
                _partition
            };
            InitializePartitions();
        }
        #endregion

        #region Update methods
        /// <summary>
        /// Combo entries are 1-based, while Input.Id and the device number are 0-based. For
        /// example, selecting entry 5 (or NamedLine index 5) sets both to 4. Reorder is raised only
        /// when the zone actually changes.
        /// </summary>
        private void UpdateZoneNumber()
        {
            if (_zoneNumber.ComboBoxItems.Count == 0)
            {
                return;
            }

            // A null selection can occur when the keypad's own zone is not in the list; it is
            // ignored so the zone stays unchanged.
            if (_zoneNumber.SelectedItemObservable == null)
            {
                return;
            }

            short newNumber = (short)(_zoneNumber.SelectedItemObservable is NamedLine
                ? ((NamedLine)_zoneNumber.SelectedItemObservable).Index - 1
                : (int)_zoneNumber.SelectedItemObservable - 1);
            if (Input.Id != newNumber)
            {
                Input.Id = newNumber;
                Input.WirelessDevice.Number = (uint)newNumber;
                _name.Hint = Input.WirelessDevice.ToString();
                Reorder?.Invoke();
            }
        }

        /// <summary>
        /// Offers each zone index from 0 to Counts.Zones - 1 that no wireless input, wireless
        /// output, wired input or smart-device input uses. Because &amp;&amp; binds tighter than
        /// ||, the keypad's own zone is always kept. Example: with 4 zones, a wired input on Id 1
        /// and this keypad on Id 3, the entries are 1, 3 and 4.
        /// </summary>
        private void UpdateZoneNumberList()
        {
            int maxValue = _context.ObservableDevice.Counts.Zones;
            List<object> zones = new List<object>(maxValue);
            for (int i = 0; i < maxValue; ++i)
            {
                if (!_context.ObservableDevice.WirelessInputs.Any(el => el.Id == i) &&
                    !_context.ObservableDevice.WirelessOutputs.Any(el => el.WirelessDevice.Number == i) &&
                    !_context.ObservableDevice.WiredInputs.Any(el => el.Id == i) &&
                    !_context.ObservableDevice.SmartDevices.OfType<ISmartDeviceInput>().Any(el => el.LineIn == i) ||
                    Input.Id == i)
                {
                    // When named lines are supported, entries are NamedLine values rather than
                    // plain ints, and every comparison later handles both forms.
                    if (_context.CurrentContext.Properties.Support.NamedLines)
                    {
                        zones.Add((NamedLine)(i + 1));
                    }
                    else
                    {
                        zones.Add(i + 1);
                    }
                }
            }
            // The handler is detached while the items are replaced, so swapping the list cannot
            // move the keypad to another zone.
            _zoneNumber.ChangeStateAction -= UpdateZoneNumber;
            _zoneNumber.ComboBoxItems = zones;
            _zoneNumber.ChangeStateAction += UpdateZoneNumber;

            // This reselects the entry equal to Input.Id + 1. If it fires the handler,
            // UpdateZoneNumber sees the same Id and changes nothing.
            _zoneNumber.SelectedItem = _zoneNumber.ComboBoxItems.FirstOrDefault(o =>
                    o is NamedLine ? ((NamedLine)o).Index == Input.Id + 1 : (int)o == Input.Id + 1);
        }
        #endregion

        #region Actions
        private void AddActions()
        {
            _name.ChangeStateAction = () =>
            {
                Input.Name = _name.Value;
            };

            // Unchecking the lock box puts the stored response type back into the combo box.
            _isLocked.ChangeStateAction = () =>
            {
                if (!_isLocked.Checked)
                {
                    _responseType.SelectedItem = Input.ResponseType;
                }
            };

            _responseType.ChangeStateAction += () =>
            {
                // Selections that are not an InputResponseType, such as null, are ignored.
                if (!(_responseType.SelectedItemObservable is InputResponseType))
                {
                    return;
                }
                InputResponseType value = (InputResponseType)_responseType.SelectedItem;
                // Locked is stored only as IsInterlockingPermanent, leaving Input.ResponseType at
                // its previous value. The combo and partition selector are then hidden behind a
                // checked lock box.
                if (value == InputResponseType.Locked)
                {
                    Input.IsInterlockingPermanent = true;
                    _isLocked.IsVisible = true;
                    _isLocked.Checked = true;
                    _responseType.IsVisible = false;
                    _partition.IsVisible = false;
                }
                else
                {
                    Input.ResponseType = value;
                    Input.IsInterlockingPermanent = false;
                    _responseType.IsVisible = true;
                    _isLocked.IsVisible = false;
                    _partition.IsVisible = true;
                }
                // IsLocked always mirrors the permanent interlocking flag after either branch.
                Input.IsLocked = Input.IsInterlockingPermanent;
            };

            // Clears every partition flag and then sets only the selected one, so at most one
            // partition is flagged. The Keeloq resync value takes the partition Id, or 255 when
            // "None" (a string entry) is chosen.
            _partition.ChangeStateAction = () =>
            {
                UpdatePartitionDisplay_Single();

                foreach (var key in Input.Partitions.Keys.ToArray())
                {
                    Input.Partitions[key] = false;
                }
                if (_partition.SelectedItemObservable is ICpxPartition id)
                {
                    Input.Partitions[id.Id] = true;
                    Input.WirelessDevice.KeeloqCounter.Resync = (ushort)id.Id;
                }
                else
                {
                    Input.WirelessDevice.KeeloqCounter.Resync = 255;
                }
            };
        }
        #endregion

        #region Groups methods
        /// <summary>
        /// In multi-partition mode the base refresh runs first and all checkboxes are then forced
        /// on again. Otherwise the single combo is rebuilt. Either way, the partition bits are then
        /// written to the configuration for this zone.
        /// </summary>
        private void PartitionsChanged(PartitionsChangedMessage message)
        {

            if (Input.SupportMultiPartitions)
            {
                base.PartitionsChanged(message);
                BindKeypadToAllPartitions();
            }
            else
            {
                RefreshPartitions_Single();
            }

            UpdatePartitionContext(_context.CurrentContext, Input.Id);
        }

        /// <summary>
        /// The base refresh recreates the checkboxes, so binding to all partitions must follow it.
        /// </summary>
        private void RefreshPartitions_Multi()
        {
            RefreshPartitions();
            BindKeypadToAllPartitions();
        }

        private void BindKeypadToAllPartitions()
        {
            foreach (ListItemModel item in PartitionsGroup.Items)
            {
                if (item is CheckableListItemModel control)
                {
                    control.IsReadOnly = true;
                    control.Checked = true;
                    control.IsInactive = true;
                }
            }
        }

        /// <summary>
        /// Remembers the one flagged partition, resets the flag dictionary to the device's current
        /// partitions (all false), and rebuilds the combo as "None" followed by the partitions
        /// ordered by Id. If the remembered partition no longer exists, SingleOrDefault yields null
        /// as the selection.
        /// </summary>
        private void RefreshPartitions_Single()
        {
            bool partitionChecked = Input.Partitions.Count(e => e.Value) > 0;
            short savedPartition = Input.Partitions.SingleOrDefault(e => e.Value).Key;

            Input.Partitions = _context.ObservableDevice.Partitions
                .Select(pt => new { key = pt.Id, val = false })
                .ToDictionary(k => k.key, k => k.val);

            List<object> partitions = _context.ObservableDevice.Partitions
                .OrderBy(e => e.Id)
                .Select(e => (object)e)
                .ToList();
            partitions.Insert(0, Resource.None);

            _partition.ComboBoxItems = partitions;

            _partition.SelectedItem = partitionChecked ?
                _context.ObservableDevice.Partitions.SingleOrDefault(e => e.Id == savedPartition) :
                _partition.ComboBoxItems.First();

            UpdatePartitionDisplay_Single();
        }

        /// <summary>
        /// Builds a mask from Id 0 up to the highest partition Id, with true only at the selected
        /// Id. For example, partitions 0, 1 and 3 with 1 selected give [false, true, false, false].
        /// "None" maps to -1, so every entry is false. With no partitions, the info list is empty.
        /// </summary>
        private void UpdatePartitionDisplay_Single()
        {
            var partitionMask = _context.ObservableDevice.Partitions.OrderByDescending(e => e.Id).FirstOrDefault();
            if (partitionMask == null)
            {
                Input.PartitionInfo = new List<ListItemPartitionModel>();
                return;
            }
            short max = partitionMask.Id;
            int selected = (_partition.SelectedItemObservable as ICpxPartition)?.Id ?? -1;

            List<bool> mask = new List<bool>();
            for (short i = 0; i <= max; i++)
            {
                mask.Add(i == selected);
            }

            Input.PartitionInfo = PartitionHelper.CreatePartitionInfo(mask);
        }

        #endregion

        #region Remove
        public void Remove()
        {
            // The removal message carries a callback that closes this view.
            _messenger.Publish(new RemoveDeviceMessage(this, this, async () => await CloseCommand()));
        }
        #endregion

        #region Context
        /// <summary>
        /// Reads the input options for the zone, sets one bit per partition index from 0 to
        /// Counts.Partitions - 1 (indices missing from the dictionary count as false), writes the
        /// options back, and records both the options value and the partitions mask as sections.
        /// </summary>
        private void UpdatePartitionContext(IDevice device, int id)
        {
            CpxInputOptions inputOptions = _memoryMapService.GetParam<CpxInputOptions>(device.Config, id);
            for (short i = 0; i < device.Counts.Partitions; ++i)
            {
                bool value = Input.Partitions.ContainsKey(i) && Input.Partitions[i];
                inputOptions.SetPartition(i, value);
            }

            _memoryMapService.SetParam(device.Config, inputOptions);
            Input.AddOrUpdateSection(new SectionValue(SectionType.InputData_Options, inputOptions.Value));
            Input.AddOrUpdateSection(new SectionValue(SectionType.Partitions, Functions.GetPartitionsMask(Input.Partitions)));
        }

        /// <summary>
        /// Only CPX devices are handled; any other device leaves everything unchanged. The section
        /// list is cleared first and then rebuilt in full.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            if (!(device is ICpxDevice target))
            {
                return;
            }

            short id = Input.Id;
            Input.SnapLSections.Clear();

            Input.AddOrUpdateSection(new SectionValue(SectionType.SerialNumber, Functions.WirelessDeviceSerialNumberToString(Input.WirelessDevice.SerialNumber, true)));
            // LineIn is written 1-based, so zone Id 4 is sent as 5.
            Input.AddOrUpdateSection(new SectionValue(SectionType.LineIn, 1, Input.Id + 1));
            Input.AddOrUpdateSection(new SectionValue(SectionType.SignalLED, Input.SignalAlarmWithLED ? 1 : 0));
            if (Input.IsInterlockingPermanent)
            {
                Input.AddOrUpdateSection(new SectionValue(SectionType.VeryFrequentAlarms));
            }
            // A sync number section is added only when the Keeloq sync counter is non-zero.
            if (Input.WirelessDevice.KeeloqCounter.Sync != 0)
            {
                Input.AddOrUpdateSection(new SectionValue(SectionType.SyncNumber, Input.WirelessDevice.KeeloqCounter.Sync));
            }

            // InputOptions
            CpxInputOptions options = _memoryMapService.GetParam<CpxInputOptions>(device.Config, id);
            // The enabled options are saved before UpdatePartitionContext reads the same parameter
            // back, so the partition bits are applied on top of the cleared disabled flag.
            options.IsDisabled = false;

            _memoryMapService.SetParam(device.Config, options);
            Input.AddOrUpdateSection(new SectionValue(SectionType.InputData_Options, options.Value));

            // InputPartitions
            UpdatePartitionContext(device, id);

            // InputMode
            CpxInputMode inputMode = _memoryMapService.GetParam<CpxInputMode>(device.Config, id);
            inputMode.Mode = InputMode.Normal;
            // Interlocking is taken from the current combo selection, matching how the response
            // handler sets IsInterlockingPermanent.
            inputMode.IsInterlockingPermanent = (InputResponseType)_responseType.SelectedItemObservable == InputResponseType.Locked;

            _memoryMapService.SetParam(device.Config, inputMode);
            Input.AddOrUpdateSection(new SectionValue(SectionType.InputData_Mode, inputMode.Value));

            // InputResponseType
            CpxInputResponseType responseType = _memoryMapService.GetParam<CpxInputResponseType>(device.Config, id);
            responseType.Value = (byte)Input.ResponseType;

            _memoryMapService.SetParam(device.Config, responseType);
            Input.AddOrUpdateSection(new SectionValue(SectionType.InputData_ResponseType, responseType.Value));

            // InputName
            CpxInputName inputName = _memoryMapService.GetParam<CpxInputName>(device.Config, id);
            inputName.Value = _name.Value;

            _memoryMapService.SetParam(device.Config, inputName);
            Input.AddOrUpdateSection(new SectionValue(SectionType.Name, inputName.Value));

            // The WirelessInput built from the keypad receives the section list just assembled and
            // is appended to the target's wireless inputs.
            WirelessInput wirelessInput = InputFactory.GetWirelessInput(Input);
            wirelessInput.SnapLSections = Input.SnapLSections;

            target.WirelessInputs.Add(wirelessInput);
        }
        #endregion
    }
}
