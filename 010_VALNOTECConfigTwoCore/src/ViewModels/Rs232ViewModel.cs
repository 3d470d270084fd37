/*
 * Binds the RS-232 transmitter settings of a device configuration to a settings page built from
 * list-item models in three groups: serial port, buffer flushing and advanced port options. When a
 * NewConfigurationMessage arrives, the Initialize path reads each parameter from the current
 * context's config through the memory map service into the controls. UpdateContext runs the
 * reverse path into a given device's config. Both paths fetch the shared TransmitterRs232Options
 * parameter once and pass it to the buffer-flushing and advanced helpers; on update it is written
 * back last. Several states are encoded in other values: a baud rate of zero means the port is
 * inactive, a zero presence interval means testing is off, and a cleared option flag means no
 * flushing character.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Implements IContextUpdater so the edits made on this page can be written into a device
    /// through UpdateContext.
    /// </summary>
    public class Rs232ViewModel : BaseViewModel, IContextUpdater
    {
        private GroupListItemModel _serialPortSettingsGroup = new GroupListItemModel { Text = Resource.SerialPortSettings };
        private readonly CheckableListItemModel _isActive = new CheckableListItemModel { Text = Resource.Active2 };
        /// <summary>
        /// Offered baud rates are boxed ints, which the (int) casts in InitializeSerialPortSettings
        /// and UpdateContextSerialPortSettings rely on. The item stays hidden until the active
        /// checkbox turns it on.
        /// </summary>
        private readonly ComboBoxListItemModel _baudRate = new ComboBoxListItemModel
        {
            Text = Resource.BaudRate,
            ComboBoxItems = new List<object> { 1200, 2400, 4800, 9600, 19200, 38400, 57600, 115200 },
            IsVisible = false
        };
        private readonly ComboBoxListItemModel _parity = new ComboBoxListItemModel
        {
            Text = Resource.Parity,
            ComboBoxItems = Enum.GetValues(typeof(TransmitterRs232Parity.ParityType)).Cast<object>().ToList(),
            IsVisible = false
        };
        /// <summary>
        /// Stop bits are boxed bytes, so the (byte) casts on read and write match the items.
        /// </summary>
        private readonly ComboBoxListItemModel _stopBits = new ComboBoxListItemModel
        {
            Text = Resource.StopBits,
            ComboBoxItems = new List<object> { (byte)1, (byte)2 },
            IsVisible = false
        };
        private readonly ComboBoxListItemModel _flowControl = new ComboBoxListItemModel
        {
            Text = Resource.FlowControl,
            ComboBoxItems = Enum.GetValues(typeof(TransmitterRs232FlowControl.FlowControlType)).Cast<object>().ToList(),
            IsVisible = false
        };
        private GroupListItemModel _bufferFlushingGroup = new GroupListItemModel { Text = Resource.BufferFlushing };
        /// <summary>
        /// Items are filled in InitializeControls rather than here, because the last entry must be
        /// Resource.None, which marks that no flushing character is set.
        /// </summary>
        private readonly ComboBoxListItemModel _afterReceivingAsciiCharacter = new ComboBoxListItemModel { Text = Resource.AfterReceivingAsciiCharacter };
        private readonly ComboBoxTimeItemModel _afterTime = new ComboBoxTimeItemModel { Text = Resource.AfterTime, ComboBoxItems = new List<object> { (GaltaLio.Models.TimeElement)1000011, (GaltaLio.Models.TimeElement)1000013, (GaltaLio.Models.TimeElement)1000014, (GaltaLio.Models.TimeElement)1000015, (GaltaLio.Models.TimeElement)1000016, (GaltaLio.Models.TimeElement)1000017, (GaltaLio.Models.TimeElement)1000020, (GaltaLio.Models.TimeElement)1000022, (GaltaLio.Models.TimeElement)1000029, (GaltaLio.Models.TimeElement)1000030, (GaltaLio.Models.TimeElement)1000033, (GaltaLio.Models.TimeElement)1000035, (GaltaLio.Models.TimeElement)1000037, (GaltaLio.Models.TimeElement)1000038 }, CustomValueType = GaltaLio.Models.TimeValue.TimeType.SEC };
        /// <summary>
        /// Number of received characters after which the buffer is flushed, limited to the range 1
        /// to 255.
        /// </summary>
        private readonly NumericListItemModel _afterReceivingNumberOfCharacters = new NumericListItemModel { Text = Resource.AfterReceivingNumberOfCharacters, Min = 1, Max = 255 };
        private GroupListItemModel _advancedPortSettingsGroup = new GroupListItemModel { Text = Resource.PortSettings };
        private readonly CheckableListItemModel _isDisableDataReceiving = new CheckableListItemModel { Text = Resource.DisableDataReceiving };
        private readonly CheckableListItemModel _isDisableDataSending = new CheckableListItemModel { Text = Resource.DisableDataSending };
        private readonly CheckableListItemModel _isHalfDuplexMode = new CheckableListItemModel { Text = Resource.HalfDuplexMode };
        /// <summary>
        /// This checkbox carries its own child items (test message, interval and retransmit),
        /// assigned in InitializeGroups, instead of those items appearing flat in the advanced
        /// group.
        /// </summary>
        private readonly CheckableListItemModel _isCheckTestsSendByDeviceConnectedToThePort = new CheckableListItemModel { Text = Resource.CheckTestsSendByDeviceConnectedToThePort };
        private readonly TextListItemModel _testMessage = new TextListItemModel(31) { Text = Resource.TestMessage, IsVisible = false, Hint = Resource.EnterTestMessage };
        private readonly ComboBoxTimeItemModel _testPresenceEvery = new ComboBoxTimeItemModel { Text = Resource.TestPresenceEvery, ComboBoxItems = new List<object> { (GaltaLio.Models.TimeElement)1000011, (GaltaLio.Models.TimeElement)1000013, (GaltaLio.Models.TimeElement)1000014, (GaltaLio.Models.TimeElement)1000015, (GaltaLio.Models.TimeElement)1000016, (GaltaLio.Models.TimeElement)1000017, (GaltaLio.Models.TimeElement)1000020, (GaltaLio.Models.TimeElement)1000022, (GaltaLio.Models.TimeElement)1000029, (GaltaLio.Models.TimeElement)1000030, (GaltaLio.Models.TimeElement)1000033, (GaltaLio.Models.TimeElement)1000035, (GaltaLio.Models.TimeElement)1000037, (GaltaLio.Models.TimeElement)1000038 }, IsVisible = false, CustomValueType = GaltaLio.Models.TimeValue.TimeType.SEC };
        private readonly CheckableListItemModel _isRetransmitTestMessageToTheServer = new CheckableListItemModel { Text = Resource.RetransmitTestMessageToTheServer, IsVisible = false };

        public GroupListItemModel SerialPortSettingsGroup { get => _serialPortSettingsGroup; set => SetProperty(ref _serialPortSettingsGroup, value); }
        /// <summary>
        /// The value is derived from the checkbox rather than stored, so a property change must be
        /// raised whenever the checkbox changes.
        /// </summary>
        public bool IsActive => _isActive.Checked;
        public GroupListItemModel BufferFlushingGroup { get => _bufferFlushingGroup; set => SetProperty(ref _bufferFlushingGroup, value); }
        public GroupListItemModel AdvancedPortSettingsGroup { get => _advancedPortSettingsGroup; set => SetProperty(ref _advancedPortSettingsGroup, value); }


        private readonly IMemoryMapService _memoryMapService;
        private readonly IDataContext _context;


        public override string Title => Resource.Rs232;


        /// <summary>
        /// Controls are built and grouped before the subscriptions are made, so any handler invoked
        /// afterwards sees populated groups. The subscriptions are strong references, and their
        /// tokens are kept in _subscriptionTokens.
        /// </summary>
        public Rs232ViewModel(IMemoryMapService memoryMapService, IDataContext context)
        {
            _memoryMapService = memoryMapService;
            _context = context;

            InitializeControls();
            InitializeGroups();
            AddActions();
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search, MvxReference.Strong));
        }


        private void InitializeControls()
        {
            _afterReceivingAsciiCharacter.ComboBoxItems = new List<object>(Functions.GetAllAsciiCharacters());
            _afterReceivingAsciiCharacter.ComboBoxItems.Add(Resource.None);
        }

        private void InitializeGroups()
        {
            // These lists decide both what the page shows and what Search scans.
            SerialPortSettingsGroup.Items = new List<ListItemModel> { _isActive, _baudRate, _parity, _stopBits, _flowControl, };
            BufferFlushingGroup.Items = new List<ListItemModel> { _afterReceivingAsciiCharacter, _afterTime, _afterReceivingNumberOfCharacters };
            _isCheckTestsSendByDeviceConnectedToThePort.Items = new List<ListItemModel> { _testMessage, _testPresenceEvery, _isRetransmitTestMessageToTheServer };
            AdvancedPortSettingsGroup.Items = new List<ListItemModel>
            {
                _isDisableDataReceiving, _isDisableDataSending, _isHalfDuplexMode,
                _isCheckTestsSendByDeviceConnectedToThePort
            };
        }

        private void AddActions()
        {
            // Shows the four serial parameters only while the port is active. RaisePropertyChanged
            // then refreshes anything bound to IsActive.
            _isActive.ChangeStateAction = () =>
            {
                _baudRate.IsVisible = IsActive;
                _parity.IsVisible = IsActive;
                _stopBits.IsVisible = IsActive;
                _flowControl.IsVisible = IsActive;

                RaisePropertyChanged(() => IsActive);
            };
        }

        private void Search(SearchMessage message)
        {
            // The result group is appended to the message even when nothing matched, so each
            // search adds exactly one entry for this page.
            var searchedElementsGroup = new SearchedElementsGroup { Header = Title };

            SearchAssistant.AddGroup(this, _serialPortSettingsGroup, searchedElementsGroup, message.SearchText);
            SearchAssistant.AddGroup(this, _bufferFlushingGroup, searchedElementsGroup, message.SearchText);
            SearchAssistant.AddGroup(this, _advancedPortSettingsGroup, searchedElementsGroup, message.SearchText);

            message.SearchElementsGroups.Add(searchedElementsGroup);
        }

        private void Initialize(NewConfigurationMessage message)
        {
            // Reads from the context's current configuration. The options parameter is fetched
            // once here and shared by the two helpers that use it.
            var config = _context.CurrentContext.Config;
            var rs232Options = _memoryMapService.GetParam<TransmitterRs232Options>(config);

            InitializeSerialPortSettings(config);
            InitializeBufferFlushing(config, rs232Options);
            InitializeAdvancedPortSettings(config, rs232Options);
        }

        public void UpdateContext(IDevice device, bool validates = true)
        {
            // rs232Options is fetched once and mutated by the buffer-flushing and advanced
            // helpers. The final SetParam writes their flag changes back, so it must stay after
            // both calls or those edits would never reach the config.
            var config = device.Config;
            var rs232Options = _memoryMapService.GetParam<TransmitterRs232Options>(config);

            UpdateContextSerialPortSettings(config);
            UpdateContextBufferFlushing(config, rs232Options);
            UpdateContextAdvancedPortSettings(config, rs232Options);
            _memoryMapService.SetParam(config, rs232Options);
        }

        private void InitializeSerialPortSettings(GaltaLio.Domain.MemoryMap.Config config)
        {
            var baudRate = _memoryMapService.GetParam<TransmitterRs232BaudRate>(config).Value;
            // The port counts as active for any stored baud rate of 1200 or above. Zero, which
            // UpdateContextSerialPortSettings writes for an inactive port, leaves the checkbox
            // unchecked.
            _isActive.Checked = baudRate >= 1200;
            RaisePropertyChanged(() => IsActive);

            // A stored rate that is not in the list falls back to the first item. Example: stored
            // 0 finds no match, so 1200 is preselected while the port shows as inactive; stored
            // 9600 selects 9600.
            var item = _baudRate.ComboBoxItems.SingleOrDefault(e => (int)e == (int)baudRate);
            _baudRate.SelectedItem = item ?? _baudRate.ComboBoxItems.First();

            _parity.SelectedItem = _memoryMapService.GetParam<TransmitterRs232Parity>(config).Parity;

            var bitStopParam = _memoryMapService.GetParam<TransmitterRs232StopBit>(config);
            var bitStopItem = _stopBits.ComboBoxItems.SingleOrDefault(e => (byte)e == bitStopParam.Value);
            _stopBits.SelectedItem = bitStopItem ?? _stopBits.ComboBoxItems.First();

            _flowControl.SelectedItem = _memoryMapService.GetParam<TransmitterRs232FlowControl>(config).FlowControl;
        }

        private void UpdateContextSerialPortSettings(GaltaLio.Domain.MemoryMap.Config config)
        {
            // An inactive port is written as baud rate zero, the value the read side treats as
            // off. Example: checked with 19200 selected writes 19200; unchecked writes 0 whatever
            // is selected.
            var baudRate = (uint)((_isActive.Checked) ? (int)_baudRate.SelectedItem : 0);
            _memoryMapService.SetParam<TransmitterRs232BaudRate>(config, baudRate);

            // Parity and flow control are fetched, changed and written back as whole parameter
            // objects. Baud rate and stop bits are set from plain values instead.
            var parityParam = _memoryMapService.GetParam<TransmitterRs232Parity>(config);
            parityParam.Parity = (TransmitterRs232Parity.ParityType)_parity.SelectedItem;
            _memoryMapService.SetParam(config, parityParam);

            _memoryMapService.SetParam<TransmitterRs232StopBit>(config, (byte)_stopBits.SelectedItem);

            var flowControlParam = _memoryMapService.GetParam<TransmitterRs232FlowControl>(config);
            flowControlParam.FlowControl = (TransmitterRs232FlowControl.FlowControlType)_flowControl.SelectedItem;
            _memoryMapService.SetParam(config, flowControlParam);
        }

        private void InitializeBufferFlushing(GaltaLio.Domain.MemoryMap.Config config, TransmitterRs232Options rs232Options)
        {
            // The stored byte is used directly as an index into the character list. When the
            // options flag is off, the last item, Resource.None, is selected instead and the
            // stored index is ignored.
            var selectedIndex = _memoryMapService.GetParam<TransmitterRs232BufferFlushingAfterReceivingAsciiCharacter>(config).Value;
            _afterReceivingAsciiCharacter.SelectedItem = (rs232Options.IsRs232BufferFlushingAfterReceivingAsciiCharacter)
                ? _afterReceivingAsciiCharacter.ComboBoxItems[selectedIndex] : _afterReceivingAsciiCharacter.ComboBoxItems[_afterReceivingAsciiCharacter.ComboBoxItems.Count - 1];

            // The flush time is stored in the config's unit and converted for the time combo box.
            // UpdateContextBufferFlushing converts it back with the matching converter.
            var value = Converters.TenMilisecondsToSeconds(_memoryMapService.GetParam<TransmitterRs232BufferFlushingAfterTime>(config).Value);
            _afterTime.LoadValueFrom(value);

            _afterReceivingNumberOfCharacters.Value = _memoryMapService.GetParam<TransmitterRs232BufferFlushingAfterCharacters>(config).Value;
        }

        private void UpdateContextBufferFlushing(GaltaLio.Domain.MemoryMap.Config config, TransmitterRs232Options rs232Options)
        {
            // The flag is set exactly when something other than the trailing None item is chosen;
            // with None selected, the stored index is 0. Example: choosing the item at index 13
            // sets the flag and stores 13.
            rs232Options.IsRs232BufferFlushingAfterReceivingAsciiCharacter = _afterReceivingAsciiCharacter.SelectedItem != _afterReceivingAsciiCharacter.ComboBoxItems[_afterReceivingAsciiCharacter.ComboBoxItems.Count - 1];
            var value = (byte)((rs232Options.IsRs232BufferFlushingAfterReceivingAsciiCharacter) ? _afterReceivingAsciiCharacter.SelectedIndex : 0);
            _memoryMapService.SetParam<TransmitterRs232BufferFlushingAfterReceivingAsciiCharacter>(config, value);

            // Holds the value converted back into the config's unit, the inverse of the conversion
            // applied in InitializeBufferFlushing.
            var timeInSeconds = (uint)Converters.SecondsToTenMiliseconds(_afterTime.SelectedValueInCustomValueType.Value);
            _memoryMapService.SetParam<TransmitterRs232BufferFlushingAfterTime>(config, timeInSeconds);

            // The numeric control's 1 to 255 range keeps this cast and the stored count within a
            // byte's range.
            _memoryMapService.SetParam<TransmitterRs232BufferFlushingAfterCharacters>(config, (uint)_afterReceivingNumberOfCharacters.Value);
        }

        private void InitializeAdvancedPortSettings(GaltaLio.Domain.MemoryMap.Config config, TransmitterRs232Options rs232Options)
        {
            // The four option flags map one-to-one between rs232Options and their checkboxes,
            // mirrored in UpdateContextAdvancedPortSettings.
            _isDisableDataReceiving.Checked = rs232Options.IsDisableDataReceiving;
            _isDisableDataSending.Checked = rs232Options.IsDisableDataSending;
            _isHalfDuplexMode.Checked = rs232Options.IsHalfDuplexMode;
            _isRetransmitTestMessageToTheServer.Checked = rs232Options.IsRetransmitTestMessageToServer;

            // A nonzero interval both checks presence testing and loads the interval. With zero,
            // the interval combo box keeps whatever it held before.
            var presenceEvery = Converters.TenMilisecondsToSeconds(_memoryMapService.GetParam<TransmitterRs232TestPresenceEvery>(config).Value);
            _isCheckTestsSendByDeviceConnectedToThePort.Checked = presenceEvery > 0;
            if (_isCheckTestsSendByDeviceConnectedToThePort.Checked)
                _testPresenceEvery.LoadValueFrom(presenceEvery);

            // The test message is read through GetDtaParam with false as its flag, matching the
            // GetDtaParam and SetDtaParam calls on the update side.
            _testMessage.Value = _memoryMapService.GetDtaParam<TransmitterRs232TestMessage>(config, false).Message;
        }

        private void UpdateContextAdvancedPortSettings(GaltaLio.Domain.MemoryMap.Config config, TransmitterRs232Options rs232Options)
        {
            rs232Options.IsDisableDataReceiving = _isDisableDataReceiving.Checked;
            rs232Options.IsDisableDataSending = _isDisableDataSending.Checked;
            rs232Options.IsHalfDuplexMode = _isHalfDuplexMode.Checked;
            rs232Options.IsRetransmitTestMessageToServer = _isRetransmitTestMessageToTheServer.Checked;

            // With presence testing unchecked the interval is written as zero, which
            // InitializeAdvancedPortSettings reads as unchecked.
            var presenceEvery = (uint)((_isCheckTestsSendByDeviceConnectedToThePort.Checked) ? Converters.SecondsToTenMiliseconds(_testPresenceEvery.SelectedValueInCustomValueType.Value) : 0);
            _memoryMapService.SetParam<TransmitterRs232TestPresenceEvery>(config, presenceEvery);

            // The existing message parameter is fetched so that only its Message is replaced
            // before it is written back with the same false flag.
            var testMessageParam = _memoryMapService.GetDtaParam<TransmitterRs232TestMessage>(config, false);
            testMessageParam.Message = _testMessage.Value;
            _memoryMapService.SetDtaParam(config, testMessageParam, false);
        }
    }
}
