/*
 * Concrete SMS-mode profile editor that adds MCC and MNC fields to the profile group. It loads all
 * field values from the current context's memory map in Initialize and writes them back to a
 * device's map in UpdateContext. Initialize hands the shared SmsModeChannel to the profile, so
 * server-number edits made here reach the profile as well.
 */
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Domain.Device;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages.ConfigurationMessages;
using GaltaLio.Domain.ConnectionChannel;
using SelriRix.Core.ObservableDevice.Transmitter.ConnectionChannel;
using SelriRix.Core.ViewModels.LeftMenu.Transmitter.ConnectionChannels;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Resources;
using System.Collections.Generic;
using System.Linq;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SmsModeProfileTransmitterViewModel : SmsModeProfileTransmitterBaseViewModel
    {
        private readonly TextNumericPortListItemModel _mccNumber;
        private readonly TextNumericPortListItemModel _mncNumber;

        public SmsModeProfileTransmitterViewModel(IDataContext context, IMemoryMapService memoryMapService) : base(context, memoryMapService)
        {
            // Each code field takes at most 3 characters.
            _mccNumber = new TextNumericPortListItemModel(3, _messenger)
            { Text = Resource.Mcc, ValueRegexAction = Functions.IsValidMcc, Hint = Resource.EnterMcc };
            _mncNumber = new TextNumericPortListItemModel(3, _messenger)
            { Text = Resource.Mnc, ValueRegexAction = Functions.IsValidMnc, Hint = Resource.EnterMnc };

            // Called here rather than in the base constructor, so the MCC and MNC fields already
            // exist when the groups are built.
            InitializeGroups();
            AddActions();
        }

        protected override void InitializeGroups()
        {
            base.InitializeGroups();
            _profileGroup.Items = new List<ListItemModel> { _profileName, _mccNumber, _mncNumber };
        }

        protected override void AddActions()
        {
            base.AddActions();

            // These actions write to _profile without a null check, unlike the name action in the
            // base.
            _mccNumber.ChangeStateAction = () => _profile.Mcc = _mccNumber.Value;
            _mncNumber.ChangeStateAction = () => _profile.Mnc = _mncNumber.Value;
        }

        public override void Initialize(ConnectionChannelProfileObservable profile)
        {
            // Values are read from the current context's config. UpdateContext instead writes to
            // the config of the device it is given.
            var config = _context.CurrentContext.Config;
            Profile = profile;

            var index = Profile.Index;
            // One parameter holds both codes. It is read once and then split into the MCC and MNC
            // fields.
            var operatorsCodes = _memoryMapService.GetParam<TransmitterProfileOperatorsCodes>(config, index);

            _profileName.Value = _memoryMapService.GetParam<TransmitterProfileName>(config, index).Value;
            _profileName.Value = profile.Name;
            _profileName.Hint = profile.GetDefaultName;

            _mccNumber.Value = operatorsCodes.Mcc;
            _mncNumber.Value = operatorsCodes.Mnc;

            _primaryServerPhoneNumber.Value = _memoryMapService.GetParam<TransmitterProfilePrimaryServerPhoneNumber>(config, index).Value;

            // From here on, the profile and this view model share one channel object, so later
            // number changes show up through the profile.
            Profile.SmsChannel = _channel;
        }

        public override void UpdateContext(IDevice device, bool validates = true)
        {
            if (!IsShown)
                return;

            var index = _profile.Index;
            var config = device.Config;

            _memoryMapService.SetParam<TransmitterProfileName>(config, _profileName.Value, index);

            // Read-modify-write: the stored parameter is fetched, its Mcc and Mnc are replaced,
            // and its combined Value is written back.
            var operatorsCodes = _memoryMapService.GetParam<TransmitterProfileOperatorsCodes>(config, index);
            operatorsCodes.Mcc = _mccNumber.Value;
            operatorsCodes.Mnc = _mncNumber.Value;
            _memoryMapService.SetParam<TransmitterProfileOperatorsCodes>(config, operatorsCodes.Value, index);

            // Stores an empty number when the observable device has no SMS monitoring channel,
            // even if the field holds a value.
            var serverAddress = _context.ObservableDevice.MonitoringChannels.Any(e => e.Type == ChannelType.Sms) ? _primaryServerPhoneNumber.Value : string.Empty;

            // Passing validates as false skips the check. Otherwise a number that fails validation
            // leaves the map and the channel with their previous number.
            if (!validates || ValidatorAssistant.FieldValidates(_primaryServerPhoneNumber))
            {
                _memoryMapService.SetParam<TransmitterProfilePrimaryServerPhoneNumber>(config, serverAddress, index);
                _channel.PrimaryServer.PhoneNumber = serverAddress;
            }

            _logger.Info($"{this} updated context");
        }

        protected override void ClearChannelFromMap(IDevice device)
        {
            int index = _profile.Index;
            // Only the primary-server number is cleared. The name and the operator codes stay in
            // the map.
            _memoryMapService.SetParam<TransmitterProfilePrimaryServerPhoneNumber>(device.Config, string.Empty, index);
        }

        protected override void Validate(ValidateMessage message)
        {
            if (IsShown)
            {
                // MCC and MNC errors are added first, then the base adds the phone-number check;
                // the base also checks IsShown itself.
                ValidatorAssistant.AddIfWrong(message, _mccNumber, $"{Resource.SmsMode} -> {Profile.DisplayName} -> {Resource.Mcc}", this);
                ValidatorAssistant.AddIfWrong(message, _mncNumber, $"{Resource.SmsMode} -> {Profile.DisplayName} -> {Resource.Mnc}", this);
            }
            base.Validate(message);
        }
    }
}
