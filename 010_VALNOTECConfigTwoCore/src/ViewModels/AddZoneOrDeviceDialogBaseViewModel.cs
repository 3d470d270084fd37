/*
 * Drives a dialog that adds one zone or device: the user picks the wireless, wired input or wired
 * output tab, and on the wireless tab types or scans a serial number. The constructor builds the
 * list controls and precomputes the free input zones, output numbers, users and keypad partitions
 * from the observable device. Prepare then opens the first tab. The three tab flags exclude each
 * other, and each one shows only the fields its kind needs. Every serial-number edit resolves the
 * device type, validates it and picks a concrete line type and the first free slot. AddCommand
 * turns the line type and the selections into a NewZoneOrDevice, publishes it through the
 * messenger and closes the dialog with it.
 */
namespace VALNOTEC.Config.Two.Core.ViewModels
{
    using System.Collections.Generic;
    using System.Linq;
    using BrabeTia.MvvmApp.Models.ListModels;
    using BrabeTia.MvvmApp.ViewModels;
    using GaltaLio.DataContext;
    using GaltaLio.Domain.Device;
    using GaltaLio.Domain.Device.CpxDevice;
    using GaltaLio.Domain.Inputs;
    using GaltaLio.Domain.Partitions;
    using GaltaLio.Domain.SmartDevices;
    using GaltaLio.Domain.Users;
    using GaltaLio.Domain.WirelessDevices;
    using GaltaLio.Domain.WirelessDevices.Keypads;
    using GaltaLio.Factories;
    using GaltaLio.Models;
    using GaltaLio.Models.NewZoneOrDevice;
    using GaltaLio.Resources;
    using GaltaLio.Services;
    using GaltaLio.Tcl.Modules.Interfaces;
    using GaltaLio.Utils;
    using VALNOTEC.Config.Two.Core.Messages;
    using VALNOTEC.Config.Two.Core.Models.ZonesAndDevices;
    using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
    using MvvmCross.Plugin.Messenger;
    using GaltaLio.Domain.WirelessDevices.SmartTags;
    using GaltaLio.Domain.WirelessDevices.RemoteControllers;
    using System;
    using GaltaLio.Extensions;

    /// <summary>
    /// Prepare receives a DeviceLineType and the dialog closes with a NewZoneOrDevice. Subclasses
    /// can hook tab changes through OnTabSelected.
    /// </summary>
    public abstract class AddZoneOrDeviceDialogBaseViewModel : BaseDialogViewModel<AddZoneOrDeviceDialogBaseViewModel.DeviceLineType, NewZoneOrDevice>, IAddZoneOrDeviceDialogViewModel
    {
        private readonly IInputService _inputService;
        private readonly IWiredOutputService _wiredOutputService;
        private readonly ISmartTagService _smartTagService;
        private readonly IWirelessDeviceService _wirelessDeviceService;
        private readonly IRemoteControllerService _remoteControllerService;
        /// <summary>
        /// The two groups are fixed lists of controls, built once in InitializeGroups; the tabs
        /// only toggle the visibility of their items.
        /// </summary>
        private GroupListItemModel _serialNumberGroup;
        private GroupListItemModel _deviceLineGroup;
        private readonly SerialTextListItemModel _serialNumberControl;
        private readonly LabelInlineListItemModel _serialType;
        private readonly TextListItemModel _deviceZoneName;
        private readonly ComboBoxListItemModel _inputZoneNumber;
        private readonly ComboBoxListItemModel _outputZoneNumber;
        private readonly ComboBoxListItemModel _user;
        private readonly ComboBoxListItemModel _partition;
        private string _serialNumberString;
        private bool _isCorrectDevice;
        private string _zonesInfo;
        private bool _isValid;
        private bool _qrScanSupported;
        private bool _isWirelessDevice;
        private bool _isWiredInput;
        private bool _isWiredOutput;
        /// <summary>
        /// Selects which model AddCommand builds. It stays Wireless until a typed serial number
        /// resolves to one of the four concrete wireless kinds.
        /// </summary>
        private DeviceLineType _currentDeviceLineType;
        private readonly IDataContext _context;
        /// <summary>
        /// A 1-based partition number preselected for a new keypad, matching the Id + 1 values in
        /// _keyboardPartitions; 0 means no free default partition exists.
        /// </summary>
        private int _defaultKeyboardPartition;
        /// <summary>
        /// These lists are filled by CreateComboItems and hold 1-based numbers, or NamedLine values
        /// when named lines are supported. The wireless lists and the wired lists are swapped into
        /// the same combo boxes as the tab changes.
        /// </summary>
        private List<object> _inputZones;
        private List<object> _inputZonesWired;
        private List<object> _users;
        private List<object> _keyboardPartitions;
        private List<object> _outputZones;
        private List<object> _outputZonesWired;
        /// <summary>
        /// Set from the services' first free index when a remote or smart tag serial resolves, and
        /// used as that device's ZoneNumber in AddCommand.
        /// </summary>
        private uint RemoteIndex;
        private uint SmartTagIndex;

        /// <summary>
        /// Первичная инициализация параметров
        /// </summary>
        public AddZoneOrDeviceDialogBaseViewModel(IInputService inputService, 
            IWiredOutputService wiredOutputService, 
            ISmartTagService smartTagService, 
            IWirelessDeviceService wirelessDeviceService, 
            IDataContext context,
            IRemoteControllerService remoteControllerService)
        {
            _serialNumberGroup = new GroupListItemModel { Text = Resource.RequiredParameters };
            _deviceLineGroup = new GroupListItemModel { Text = Resource.AdditionalParameters };
            // Hidden until the wireless tab is chosen. Its ChangeStateAction, attached in
            // AddActions, drives all serial-number processing.
            _serialNumberControl = new SerialTextListItemModel(9)
            {
                Text = Resource.SerialNumber,

                ValueRegexAction = _ => false,
                IsVisible = false,
                Hint = Resource.EnterSerialNumber,
            };
            _serialType = new LabelInlineListItemModel
            {
                Header = Resource.Type,
                IsVisible = false
            };
            _deviceZoneName = new TextListItemModel(31)
            {
                Text = Resource.Name,
                Hint = Resource.EnterName
            };

            _inputZoneNumber = new ComboBoxListItemModel
            {
                Text = Resource.ZoneNumber,
                IsVisible = false
            };

            _outputZoneNumber = new ComboBoxListItemModel
            {
                Text = Resource.OutputNumber,
                IsVisible = false
            };

            _user = new ComboBoxListItemModel
            {
                Text = Resource.User,
                IsVisible = false
            };

            _partition = new ComboBoxListItemModel
            {
                Text = Resource.Partition,
                IsVisible = false
            };

            // _messenger belongs to the base class; AddCommand publishes the finished model on it.
            _zonesInfo = string.Empty;
            _messenger = context.Messenger;
            Title = Resource.AddZoneDevice;

            _inputService = inputService;
            _wiredOutputService = wiredOutputService;
            _wirelessDeviceService = wirelessDeviceService;
            _smartTagService = smartTagService;
            _context = context;
            _remoteControllerService = remoteControllerService;

            // Первичная инициализация
            InitializeGroups();
            // The order matters: the serial control's handler must be attached, and the lists
            // built by CreateComboItems must exist, before the combo boxes below are bound. Until
            // then the lists are still null.
            AddActions();
            CreateComboItems();

            // Support must be set before Prepare, which reads it to fall back from the wireless
            // tab and to enable QR scanning.
            Support = _context.CurrentContext.Properties.Support;

            // The combos start on the wireless lists; the wired tab handlers later replace the
            // input and output lists with their wired ones.
            _user.ComboBoxItems = _users;
            _partition.ComboBoxItems = _keyboardPartitions;
            _outputZoneNumber.ComboBoxItems = _outputZones;
            _inputZoneNumber.ComboBoxItems = _inputZones;
        }

        public GroupListItemModel SerialNumberGroup
        {
            get => _serialNumberGroup;
            set => SetProperty(ref _serialNumberGroup, value);
        }

        public GroupListItemModel DeviceLineGroup
        {
            get => _deviceLineGroup;
            set => SetProperty(ref _deviceLineGroup, value);
        }

        /// <summary>
        /// Reading this or IsCanAddWirelessDevice calls CanAddWirelessDevice. That call sets
        /// ZonesInfo and clears IsValid when no wireless kind has room, so a binding refresh can
        /// change the dialog state.
        /// </summary>
        public bool IsCanScanQrWirelessDevice =>
            this.QRScanSupported &&
            this.CanAddWirelessDevice();

        public bool IsCanAddWirelessDevice =>
            this.IsWirelessDevice &&
            this.CanAddWirelessDevice();

        /// <summary>
        /// Информация остатка датчиков в словаре, умещающихся в ПКП
        /// </summary>
        public string DetectorsInfo => $" ({_inputService.GetCurrentCountDetectors() + 1}/{_inputService.GetMaxCountDetectors()})";

        /// <summary>
        /// Each count adds 1 so it shows the position the new device will take. For example, 3 used
        /// of 32 gives " (4/32)". The other *Info properties follow the same pattern with their own
        /// service counts.
        /// </summary>
        public string DetectorsPircamInfo => $" ({_inputService.GetCurrentCountDetectorsPircam() + 1}/{_inputService.GetMaxCountDetectorsPircam()})";

        /// <summary>
        /// Информация остатка сирен в словаре, умещающихся в ПКП
        /// </summary>
        public string SirensInfo => $" ({_inputService.GetCurrentCountSirens() + 1}/{_inputService.GetMaxCountSirens()})";

        /// <summary>
        /// Информация остатка клавиатур в словаре, умещающихся в ПКП
        /// </summary>
        public string KeypadsInfo => $" ({_inputService.GetCurrentCountKeypads() + 1}/{_inputService.GetMaxCountKeypads()})";

        /// <summary>
        /// Информация остатка брелоков в словаре, умещающихся в ПКП
        /// </summary>
        public string SmartTagsInfo => $" ({_smartTagService.GetCurrentCountSmartTags() + 1}/{_smartTagService.GetMaxCountSmartTags()})";

        /// <summary>
        /// Информация остатка шлейфов в словаре, умещающихся в ПКП
        /// </summary>
        public string WiredInputsInfo => $"{Resource.WiredInputs} ({_inputService.GetCurrentCountWired() + 1}/{_inputService.GetMaxCountWired()})";

        /// <summary>
        /// Информация остатка кроссируемых выходов в словаре, умещающихся в ПКП
        /// </summary>
        public string WiredOutputsInfo => $"{Resource.WiredOutputs} ({_wiredOutputService.GetCurrentCountWired() + 1}/{_wiredOutputService.GetMaxCountWired()})";

        /// <summary>
        /// Информация остатка пультов в словаре, умещающихся в ПКП
        /// </summary>
        public string RemoteControllersInfo => $" ({_remoteControllerService.GetCurrentCountRemotes() + 1}/{_remoteControllerService.GetMaxCountRemotes()})";

        public string SerialNumberString
        {
            get => _serialNumberString;
            set
            {
                SetProperty(ref _serialNumberString, value);
                // Every edit re-parses the text. When TryGetDevice returns null, the type becomes
                // null and WirelessType shows an empty label. The parsed number and the maximum
                // length come back through the out parameters either way, and the control's length
                // limit follows what was typed.
                CurrentWirelessDeviceType = _wirelessDeviceService.TryGetDevice(_serialNumberString, out var wirelessSerialNumber, out var maxLength)?.Type;
                WirelessSerialNumber = wirelessSerialNumber;

                _serialNumberControl.UpdateMaxLength(maxLength);
            }
        }

        /// <summary>
        /// Длина серийного номера устройства.
        /// Используется для поддержки хаоса в обмене серийными номерами устройств - numbers -> strings
        /// </summary>
        public int SerialNumberLength => Functions.SerialNumberLength(WirelessSerialNumber);

        /// <summary>
        /// Тип устрока, с зависимости от длины вводимого серийного номера
        /// </summary>
        public WirelessDeviceType? CurrentWirelessDeviceType { get; private set; }

        /// <summary>
        /// The numeric form of the typed or scanned serial. It is used to look up the device
        /// instance, to derive the expected serial length and as SerialNumber in the wireless
        /// models.
        /// </summary>
        private uint WirelessSerialNumber { get; set; }

        /// <summary>
        /// Name of the device type the typed serial number stands for, shown beside it.
        /// </summary>
        private string WirelessType => CurrentWirelessDeviceType.HasValue ? Functions.EnumDescriptionToString(CurrentWirelessDeviceType.Value) : string.Empty;

        /// <summary>
        /// The getter ANDs the stored flag with IsValid, so handlers that set it true still read
        /// false while IsValid is false. This is why the IsValid setter raises a change for it.
        /// </summary>
        public bool IsCorrectDevice
        {
            get => _isCorrectDevice && IsValid;
            set => SetProperty(ref _isCorrectDevice, value);
        }

        public string ZonesInfo
        {
            get => _zonesInfo;
            set => SetProperty(ref _zonesInfo, value);
        }

        public bool IsValid
        {
            get => _isValid;
            set
            {
                SetProperty(ref _isValid, value);
                RaisePropertyChanged(() => IsCorrectDevice);
            }
        }

        public bool QRScanSupported
        {
            get => _qrScanSupported;
            set => SetProperty(ref _qrScanSupported, value);
        }

        /// <summary>
        /// Setting true clears the other two flags, whose setters only store false, then
        /// reconfigures the fields. It does this even when the flag was already true, so picking
        /// the same tab again resets its fields. Setting false only stores the value.
        /// </summary>
        public bool IsWirelessDevice
        {
            get => _isWirelessDevice;
            set
            {
                SetProperty(ref _isWirelessDevice, value);

                if (value)
                {
                    IsWiredInput = false;
                    IsWiredOutput = false;
                    OnWirelessDeviceSelected();
                    OnTabSelected();
                }

                RaisePropertyChanged(() => IsCanAddWirelessDevice);
            }
        }

        /// <summary>
        /// Same pattern as IsWirelessDevice: true clears the other tabs and runs the wired-input
        /// setup, and false just stores.
        /// </summary>
        public bool IsWiredInput
        {
            get => _isWiredInput;
            set
            {
                SetProperty(ref _isWiredInput, value);
                if (value)
                {
                    IsWirelessDevice = false;
                    IsWiredOutput = false;
                    OnWiredInputSelected();
                    OnTabSelected();
                }
            }
        }

        /// <summary>
        /// Same pattern again, for the wired-output tab.
        /// </summary>
        public bool IsWiredOutput
        {
            get => _isWiredOutput;
            set
            {
                SetProperty(ref _isWiredOutput, value);

                if (value)
                {
                    IsWirelessDevice = false;
                    IsWiredInput = false;
                    OnWiredOutputSelected();
                    OnTabSelected();
                }
            }
        }

        public DeviceLineType CurrentDeviceLineType
        {
            get => _currentDeviceLineType;
            set => SetProperty(ref _currentDeviceLineType, value);
        }

        /// <summary>
        /// Capabilities of the current device. They decide which wireless kinds can be added, QR
        /// support, and whether a wireless siren also takes an input zone.
        /// </summary>
        public DeviceSupportedProperties Support { get; set; }

        /// <summary>
        /// Проверка валидности введенного пользователем серийного номера
        /// </summary>
        public Func<WirelessDevice, bool, ValidateDeviceTypeResult> IsCorrectWirelessDeviceType { get; set; }

        /// <summary>
        /// The advanced controls in display order; DeviceLineGroup receives a copy of this list.
        /// </summary>
        private IList<ListItemModel> _allAdvancedControls;

        /// <summary>
        /// A null scan result is ignored. The wireless tab is selected first, which resets the
        /// fields, and then the control's limit is set from the length derived from the parsed
        /// number before the scanned text is assigned.
        /// </summary>
        public void ScannedSerialNumber(string serialNumber)
        {
            if (serialNumber == null)
            {
                return;
            }

            IsWirelessDevice = true;

            _wirelessDeviceService.TryGetDevice(serialNumber, out var wirelessSerialNumber, out var maxLength);
            WirelessSerialNumber = wirelessSerialNumber;

            var deviceSerialLength = Functions.SerialNumberLength(wirelessSerialNumber);

            _serialNumberControl.UpdateMaxLength(deviceSerialLength);

            _serialNumberControl.Value = serialNumber;
        }

        /// <summary>
        /// The three tab commands only set their flag; all the setup runs in the property setters.
        /// </summary>
        public void WirelessDeviceSelectedCommand()
        {
            IsWirelessDevice = true;
        }

        public void WiredInputSelectedCommand()
        {
            IsWiredInput = true;
        }

        public void WiredOutputSelectedCommand()
        {
            IsWiredOutput = true;
        }

        /// <summary>
        /// Добавление нового устройства
        /// </summary>
        public async void AddCommand()
        {
            // Converts the 1-based selection to a 0-based zone id, or to 255 when nothing is
            // selected. For example, picking zone 5 gives 4.
            var inputZoneAlignment = (ushort)(_inputZoneNumber.SelectedItemObservable == null ? 255 : Convert.ToInt32(_inputZoneNumber.SelectedItemObservable) - 1);

            ushort outputZoneAlignment;
            // Numbers up to the wired output count map to a wired id (number - 1): with 4 wired
            // outputs, picking 3 gives 2. Higher numbers are mapped through the device's wireless
            // output numbering. The result is 255 when nothing is selected or the context is not
            // an ICpxDevice.
            if (_outputZoneNumber.SelectedItemObservable == null)
            {
                outputZoneAlignment = 255;
            }
            else
            {
                var outputZoneNumber = Convert.ToInt32(_outputZoneNumber.SelectedItemObservable);
                var cpxDevice = _context.CurrentContext as ICpxDevice;

                if (outputZoneNumber <= _context.CurrentContext.Counts.WiredOutputs)
                {
                    outputZoneAlignment = (ushort)(outputZoneNumber - 1);
                }
                else
                {
                    outputZoneAlignment = (ushort)(cpxDevice?.WirelessOutputNumberToId(outputZoneNumber) ?? 255);
                }
            }

            // Builds the model for CurrentDeviceLineType. The plain Wireless value has no case and
            // yields null, so AddCommand returns without publishing or closing.
            NewZoneOrDevice ModelCreator()
            {
                switch (CurrentDeviceLineType)
                {
                    case DeviceLineType.WiredInput:
                        return new NewWiredInput
                        {
                            Name = _deviceZoneName.Value,
                            ZoneNumber = inputZoneAlignment,
                        };
                    case DeviceLineType.WiredOutput:
                        return new NewWiredOutput
                        {
                            Name = _deviceZoneName.Value,
                            OutputNumber = outputZoneAlignment,
                        };
                    case DeviceLineType.WirelessInput:
                        // Value requires CurrentWirelessDeviceType to be set. The wireless-input
                        // line type is only assigned after the typed serial resolved to a device
                        // instance.
                        var type = this.CurrentWirelessDeviceType.Value;

                        if (type == WirelessDeviceType.Keypad)
                        {
                            var device = this._wirelessDeviceService.GetDeviceInstance(this.WirelessSerialNumber);
                            // The partition is the selected 1-based number when an int is
                            // selected. When the None entry, a string, is selected, it falls back
                            // to UnassignedPartition.
                            return new NewWirelessKeypad
                            {
                                Name = _deviceZoneName.Value,
                                ZoneNumber = inputZoneAlignment,
                                SerialNumber = WirelessSerialNumber,
                                Partition = _partition.SelectedItemObservable is int v
                                    ? v
                                    : WirelessKeypadObservable.UnassignedPartition,
                                SupportMultiPartitions = (device as Keypad)?.SupportMultiPartitions ?? false
                            };
                        }
                        else
                        {
                            return new NewWirelessInput
                            {
                                Name = _deviceZoneName.Value,
                                ZoneNumber = inputZoneAlignment,
                                SerialNumber = WirelessSerialNumber,
                            };
                        }
                    case DeviceLineType.WirelessOutput:
                        // A siren takes the selected input zone as its ZoneNumber only when the
                        // device supports sirens with zones; otherwise ZoneNumber repeats the
                        // output id.
                        return new NewWirelessOutput
                        {
                            Name = _deviceZoneName.Value,
                            ZoneNumber = Support.WirelessSirenWithZones ? inputZoneAlignment : outputZoneAlignment,
                            OutputNumber = outputZoneAlignment,
                            SerialNumber = WirelessSerialNumber,
                        };
                    case DeviceLineType.WirelessRemote:
                        // Remotes and smart tags take no name or combo number. They use the index
                        // captured when the serial resolved and the selected user, which may be
                        // the unassigned user at the head of the list.
                        return new NewWirelessRemoteController
                        {
                            ZoneNumber = (ushort)RemoteIndex,
                            User = (IUser)_user.SelectedItemObservable,
                            SerialNumber = WirelessSerialNumber,
                        };
                    case DeviceLineType.WirelessSmart:
                        return new NewWirelessSmartTag
                        {
                            ZoneNumber = (ushort)SmartTagIndex,
                            User = (IUser)_user.SelectedItemObservable,
                            SerialNumber = WirelessSerialNumber,
                        };
                }

                return null;
            }

            var model = ModelCreator();
            if (model == null)
            {
                return;
            }

            // The model is published before the dialog closes with the same model as its result.
            _messenger.Publish(new NewZoneOrDeviceMessage(this, model));
            await CloseCommand(model);
        }

        /// <summary>
        /// Runs after every tab setup, including repeated selections of the same tab.
        /// </summary>
        protected virtual void OnTabSelected()
        {
        }

        /// <summary>
        /// True if at least one supported wireless kind still has room. When none has, it also
        /// writes the limit message and clears IsValid, which disables IsCorrectDevice.
        /// </summary>
        private bool CanAddWirelessDevice()
        {
            var available =
                (Support.AvaKey && this._smartTagService.CanAddSmartTag()) ||
                (Support.RemoteController && this._remoteControllerService.CanAddRemoteController()) ||
                (Support.WirelessDevice && this._inputService.IsAvailableWirelessLine());

            if (!available)
            {
                ZonesInfo = Resource.WirelessDeviceLimitHasBeenReached;
                IsValid = false;
            }

            return available;
        }

        /// <summary>
        /// Вызывается при выборе типа устройства "Беспроводное устройство"
        /// </summary>
        private void OnWirelessDeviceSelected()
        {
            // Wired tabs may have left IsValid false and swapped in the wired lists, so both are
            // restored here before the serial control is shown.
            IsValid = true;
            IsCorrectDevice = false;
            ZonesInfo = string.Empty;

            _deviceZoneName.IsVisible = false;
            _inputZoneNumber.IsVisible = false;
            _inputZoneNumber.Info = string.Empty;
            _outputZoneNumber.IsVisible = false;
            _user.IsVisible = false;

            _outputZoneNumber.ComboBoxItems = _outputZones;
            _inputZoneNumber.ComboBoxItems = _inputZones;

            _serialNumberControl.IsVisible = true;
            // Re-runs the serial handler so text kept from an earlier visit is revalidated. Its
            // fields reappear only if the text still resolves to a device.
            _serialNumberControl.ChangeStateAction?.Invoke();
        }

        /// <summary>
        /// Вызывается при выборе типа устройства "Проводная зона"
        /// </summary>
        private void OnWiredInputSelected()
        {
            // Cleared first so the add action is off while the fields switch over.
            IsCorrectDevice = false;

            _serialNumberControl.IsVisible =
                _outputZoneNumber.IsVisible = 
                _user.IsVisible = 
                false;

            _inputZoneNumber.IsVisible =
            _deviceZoneName.IsVisible = true;

            try
            {
                _inputZoneNumber.ComboBoxItems = _inputZonesWired;
                // Called only for its exception: MissingFieldException signals that no wired line
                // is free. If the wired list still has entries when that happens, IsValid and
                // ZonesInfo keep their previous values.
                _inputService.GetAvailableWiredLineId();
                IsValid = true;
                ZonesInfo = WiredInputsInfo;
            }
            catch (MissingFieldException)
            {
                if (!_inputZonesWired.Any())
                { 
                    _inputZoneNumber.ComboBoxItems = new List<object>();
                    IsValid = false;
                    ZonesInfo = Resource.AllInputZonesOccupied;
                }
            }

            // Runs even after the exception. IsCorrectDevice is set true, but it still reads false
            // while IsValid is false.
            CurrentDeviceLineType = DeviceLineType.WiredInput;
            _inputZoneNumber.Info = Resource.IsEqualToInputNumber;
            _inputZoneNumber.IsVisible = true;
            _deviceZoneName.IsVisible = true;
            IsCorrectDevice = true;
        }

        /// <summary>
        /// Вызывается при выборе типа устройства "Проводной выход"
        /// </summary>
        private void OnWiredOutputSelected()
        {
            // Mirrors the wired-input tab, but for outputs. GetFirstIndex is called only to detect
            // the no-free-output exception.
            IsCorrectDevice = false;
            ZonesInfo = string.Empty;

            _serialNumberControl.IsVisible = 
            _inputZoneNumber.IsVisible =
            _user.IsVisible = false;

            try
            {
                _outputZoneNumber.ComboBoxItems = _outputZonesWired;
                _wiredOutputService.GetFirstIndex();
                IsValid = true;
                ZonesInfo = WiredOutputsInfo;
            }
            catch (MissingFieldException)
            {
                if (!_outputZonesWired.Any())
                {
                    _outputZoneNumber.ComboBoxItems = new List<object>();
                    IsValid = false;
                    ZonesInfo = Resource.AllOutputZonesOccupied;
                }
            }

            CurrentDeviceLineType = DeviceLineType.WiredOutput;
            _outputZoneNumber.IsVisible = true;
            _deviceZoneName.IsVisible = true;
            IsCorrectDevice = true;
        }

        #region private methods

        private void AddActions()
        {
            // SerialNumberString must be assigned first, because the type label and the validation
            // both read the type and number its setter resolves.
            _serialNumberControl.ChangeStateAction += () =>
            {
                SerialNumberString = _serialNumberControl.Value;
                _serialType.Text = WirelessType;
                OnSerialNumberChanged();
            };
        }

        /// <summary>
        /// Shows the fields the entered wireless device needs once its serial number is complete and
        /// valid, and picks the line type, the first free number and the count info for its kind.
        /// </summary>
        private void OnSerialNumberChanged()
        {
            // Every field is hidden and the add action is cleared on each edit. Empty text stops
            // here, leaving only the serial control visible.
            _deviceZoneName.IsVisible = _inputZoneNumber.IsVisible = _outputZoneNumber.IsVisible = _user.IsVisible = _partition.IsVisible = false;
            IsCorrectDevice = false;
            if (string.IsNullOrEmpty(SerialNumberString))
            {
                return;
            }

            // Any validation error is shown in ZonesInfo. An unknown device also stops here, in
            // that case with no message.
            var validation = ValidateSerialNumber();
            ZonesInfo = validation.ErrorMessage ?? string.Empty;
            var device = _wirelessDeviceService.GetDeviceInstance(WirelessSerialNumber);
            if (validation.ErrorMessage != null || device == null)
            {
                return;
            }

            try
            {
                if (_wirelessDeviceService.IsInput(device))
                {
                    var isKeypad = _wirelessDeviceService.IsKeypad(device);
                    CurrentDeviceLineType = DeviceLineType.WirelessInput;
                    _deviceZoneName.IsVisible = _inputZoneNumber.IsVisible = true;
                    // First() throws InvalidOperationException on an empty list, and the catch
                    // below turns that into the all-zones-occupied message.
                    _inputZoneNumber.SelectedItem = _inputZones.First();
                    // The single-partition combo appears only for keypads that cannot serve
                    // several partitions. It preselects the free default partition, or else the
                    // list's first item, which is None.
                    _partition.IsVisible = isKeypad && !((device as Keypad)?.SupportMultiPartitions ?? false);
                    _partition.SelectedItem = _defaultKeyboardPartition > 0 ? _defaultKeyboardPartition : _keyboardPartitions.First();
                    ZonesInfo = isKeypad ? KeypadsInfo : DetectorsInfo;
                }
                else if (_wirelessDeviceService.IsOutput(device))
                {
                    CurrentDeviceLineType = DeviceLineType.WirelessOutput;
                    _deviceZoneName.IsVisible = _outputZoneNumber.IsVisible = true;
                    // The input zone combo is shown, and a zone preselected, only when sirens with
                    // zones are supported; otherwise it is cleared to null.
                    _inputZoneNumber.IsVisible = Support.WirelessSirenWithZones;
                    _outputZoneNumber.SelectedItem = _outputZones.First();
                    _inputZoneNumber.SelectedItem = Support.WirelessSirenWithZones ? _inputZones.First() : null;
                    ZonesInfo = SirensInfo;
                }
                else if (_wirelessDeviceService.IsRemoteController(device))
                {
                    CurrentDeviceLineType = DeviceLineType.WirelessRemote;
                    // GetFirstIndex can throw MissingFieldException when no slot is left, and its
                    // message is shown by the catch below.
                    RemoteIndex = _remoteControllerService.GetFirstIndex();
                    _user.IsVisible = true;
                    _user.SelectedItem = _users.First();
                    ZonesInfo = RemoteControllersInfo;
                }
                else
                {
                    CurrentDeviceLineType = DeviceLineType.WirelessSmart;
                    SmartTagIndex = _smartTagService.GetFirstIndex();
                    _user.IsVisible = true;
                    _user.SelectedItem = _users.First();
                    ZonesInfo = SmartTagsInfo;
                }
            }
            catch (Exception e) when (e is MissingFieldException || e is InvalidOperationException)
            {
                // No free line, output or slot is left for this kind of device.
                ZonesInfo = e is MissingFieldException ? e.Message : Resource.AllZonesAreOccupied;
                return;
            }

            // Reached only when a kind was matched and its first free slot was found.
            IsCorrectDevice = true;
        }

        /// <summary>
        /// Валидация серийного номера. Полная версия
        /// </summary>
        private ValidateDeviceTypeResult ValidateSerialNumber()
        {
            // Runs in two phases. If the typed length equals the length derived from the parsed
            // number, the IsCorrectWirelessDeviceType callback decides. A null result, whether
            // from an unset callback or a null return, means wrong type. If that phase leaves no
            // error, a length mismatch is then reported.
            var result = new ValidateDeviceTypeResult { DeviceIsSupported = true, ErrorMessage = null };

            // Поиск по карте
            var device = _wirelessDeviceService.GetDeviceInstance(WirelessSerialNumber);
            var deviceSerialLength = Functions.SerialNumberLength(WirelessSerialNumber);

            string errorMsg = null;
            // The null-conditional Length is an int? compared with int, so null text never enters
            // the first phase.
            if (SerialNumberString?.Length == deviceSerialLength)
            {
                var validateResult = IsCorrectWirelessDeviceType?.Invoke(
                    device,
                    SerialNumberString.Length == deviceSerialLength);

                if (validateResult == null)
                {
                    errorMsg = Resource.WrongDeviceType;
                }
                else
                {
                    errorMsg = validateResult.ErrorMessage;

                    result.DeviceIsSupported = validateResult.DeviceIsSupported;
                    result.DeviceAlreadyExists = validateResult.DeviceAlreadyExists;
                }
            }

            // Проверка длины
            // Если прошла старая проверка
            if (errorMsg == default)
            {
                // Если длина строки не соотв.
                if (SerialNumberString.Length != deviceSerialLength)
                {
                    // Reached only for a length mismatch. SerialNumberString is non-empty here,
                    // because OnSerialNumberChanged returns earlier on empty text.
                    var deviceMinLength = SerialNumberLength;
                    var validateResult = IsCorrectWirelessDeviceType?.Invoke(
                        device,
                        SerialNumberString.Length == deviceSerialLength);

                    if (validateResult == null)
                    {
                        // Если устройство за пределами "драйвера"
                        // Устройство не принадлежит ни одному из списку
                        result.ErrorMessage = Resource.WrongDeviceType;
                    }
                    else
                    {
                        // A supported device gets the length template with expected, missing and
                        // typed counts. For example, an expected length of 8 and 5 typed
                        // characters give (8, 3, 5). An unsupported device gets the callback's own
                        // message instead.
                        if (validateResult.DeviceIsSupported)
                        {
                            // В случае если устройство поддерживается
                            result.ErrorMessage = string.Format(
                                Resource.SerialNumberLengthTemplate,
                                deviceMinLength,
                                deviceMinLength - SerialNumberString.Length,
                                SerialNumberString.Length);

                            result.DeviceAlreadyExists = validateResult.DeviceAlreadyExists;
                        }
                        else
                        {
                            result.DeviceIsSupported = false;
                            result.ErrorMessage = validateResult.ErrorMessage;
                        }
                    }

                    IsCorrectDevice = false;
                }
            }
            else
            {
                result.ErrorMessage = errorMsg;
            }

            return result;
        }
        #endregion

        /// <summary>
        /// Первичная инициализация полей и виждетов
        /// </summary>
        private void InitializeGroups()
        {
            // All the advanced controls share one group. The handlers switch their visibility
            // instead of adding or removing items.
            _allAdvancedControls = new List<ListItemModel>
                                   {
                                       _deviceZoneName,
                                       _inputZoneNumber,
                                       _outputZoneNumber,
                                       _user,
                                       _partition,
                                   };

            SerialNumberGroup.Items = new List<ListItemModel>
                                                   {
                                                       _serialNumberControl
                                                   };

            DeviceLineGroup.Items = new List<ListItemModel>(_allAdvancedControls);
        }

        /// <summary>
        /// Wireless falls back to the wired input tab when the device has no wireless support. The
        /// assignment below is what keeps the Wireless line type until a serial resolves, because
        /// only the wired handlers overwrite it.
        /// </summary>
        public override void Prepare(DeviceLineType deviceLineType)
        {
            if (deviceLineType == DeviceLineType.Wireless &&
                !Support.WirelessDevice)
            {
                deviceLineType = DeviceLineType.WiredInput;
            }

            QRScanSupported = Support.WirelessDevice;
            CurrentDeviceLineType = deviceLineType;

            switch (deviceLineType)
            {
                case DeviceLineType.WiredInput:
                    IsWiredInput = true;
                    break;
                case DeviceLineType.WiredOutput:
                    IsWiredOutput = true;
                    break;
                default:
                    IsWirelessDevice = true;
                    break;
            }
        }

        /// <summary>
        /// Filled once at construction from the observable device. Entries a user adds during the
        /// dialog are not reflected until a new instance is created.
        /// </summary>
        private void CreateComboItems()
        {
            IObservableDevice device = _context.ObservableDevice;

            // Пользователи
            _users = new IUser[]
                {
                    new UserObservable(
                        UserFactory.GetUnassignedUser(),
                        0,
                        device.Support.A1D8UserIds)
                }
                .Concat(device.Users)
                .ToList<object>();

            var maxInputZoneId = device.Counts.Zones;
            var maxWiredInputs = device.Counts.WiredInputs;
            _inputZones = new List<object>(maxInputZoneId);
            _inputZonesWired = new List<object>(maxInputZoneId);

            var namedLines = this._context.CurrentContext.Properties.Support.NamedLines;

            // A zone id is free when no wireless input, wireless output device number, wired input
            // or smart-device input line uses it. The offered value is the id + 1.
            for (var i = 0; i < maxInputZoneId; i++)
            {
                var isEmptyZone =
                    !device.WirelessInputs.Any(el => el.Id == i)
                    && !device.WirelessOutputs.Any(el => el.WirelessDevice.Number == i)
                    && !device.WiredInputs.Any(el => el.Id == i)
                    && !device.SmartDevices.OfType<ISmartDeviceInput>().Any(el => el.LineIn == i);

                if (isEmptyZone)
                {
                    if (i < maxWiredInputs)
                    {
                        _inputZonesWired.Add(namedLines ? (object)(NamedLine)(i + 1) : i + 1);
                    }

                    // A free id in the second block (from the wired input count up to twice that
                    // count) is also offered as wired when the wired input whose id is eight lower
                    // is in InputMode.Vass mode.
                    if (i >= maxWiredInputs && i < maxWiredInputs * 2 && device.WiredInputs.Any(wi => wi.Id == i - 8 && wi.Mode == InputMode.Vass))
                    {
                        _inputZonesWired.Add(namedLines ? (object)(NamedLine)(i + 1) : i + 1);
                    }

                    _inputZones.Add(namedLines ? (object)(NamedLine)(i + 1) : i + 1);
                }
            }

            int maxOutputZoneId = device.Counts.WirelessOutputs;
            var maxWiredOutputs = (uint)device.Counts.WiredOutputs;
            _outputZones = new List<object>(maxOutputZoneId);
            _outputZonesWired = new List<object>((int)maxWiredOutputs);

            // Wireless outputs are numbered after the wired ones. With 4 wired and 8 wireless
            // outputs, i runs 4..11 and numbers 5..12 are offered, and a wireless output with Id k
            // blocks number k + 5. AddCommand maps numbers above the wired count back through the
            // wireless numbering.
            for (uint i = maxWiredOutputs; i < maxWiredOutputs + maxOutputZoneId; i++)
            {
                if (!device.WirelessOutputs.Any(el => el.Id == i - maxWiredOutputs))
                {
                    if (!device.SmartDevices
                        .OfType<ISmartDeviceOutput>()
                        .Any(el => el.LineOut == i))
                    {
                        _outputZones.Add(i + 1);
                    }
                }
            }

            // Free wired outputs are offered as 1-based numbers, skipping those held by wired
            // outputs or smart-device output lines.
            for (uint i = 0; i < maxWiredOutputs; i++)
            {
                if (!device.WiredOutputs.Any(el => el.Id == i)
                    && !device.SmartDevices
                        .OfType<ISmartDeviceOutput>()
                        .Any(el => el.LineOut == i))
                {
                    _outputZonesWired.Add(i + 1);
                }
            }

            // Collects the partitions taken by wireless keypads whose used partitions contain no
            // unassigned entry.
            var keypads = device.WirelessInputs
                .OfType<WirelessKeypadObservable>()
                .Where(k => k.UsedPartitions.All(p => p != WirelessKeypadObservable.UnassignedPartition))
                .SelectMany(k => k.UsedPartitions);

            // With no partitions, only None is offered, and the default stays 0, so new keypads
            // preselect None.
            if (device.Partitions.Count == 0)
            {
                _keyboardPartitions = new List<object> { Resource.None };
                return;
            }

            // The default partition is the first default partition not taken by such keypads,
            // stored 1-based. For example, default ids {0, 2} with 0 taken give 3.
            var defaultPattitions = device.Partitions
                .Where(p => p.IsDefault)
                .Select(p => p.Id);

            var partitions = device.Partitions
                .OrderBy(p => p.Id)
                .Select(p => p.Id + 1);

            var freePartitions = defaultPattitions.Except(keypads);

            if (freePartitions.Any())
            {
                _defaultKeyboardPartition = freePartitions.First() + 1;
            }
            else
            {
                _defaultKeyboardPartition = 0;
            }

            // The list holds the 1-based partition numbers in id order, with None inserted at
            // index 0.
            _keyboardPartitions = partitions.Cast<object>().ToList();
            _keyboardPartitions.Insert(0, Resource.None);
        }

        /// <summary>
        /// Wireless is the generic tab value passed to Prepare. The four Wireless* kinds are set
        /// once a serial resolves and select the model built in AddCommand.
        /// </summary>
        public enum DeviceLineType
        {
            [System.ComponentModel.Description("WirelessDevice")]
            Wireless,
            [System.ComponentModel.Description(nameof(WiredInput))]
            WiredInput,
            [System.ComponentModel.Description(nameof(WiredOutput))]
            WiredOutput,
            WirelessInput,
            WirelessOutput,
            WirelessRemote,
            WirelessSmart
        }
    }
}
