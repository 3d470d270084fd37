/*
 * Backs the default SMS transmitter profile screen by loading the profile name and primary server
 * phone number from the device memory map into list items and writing them back. ViewAppearing
 * caches the monitoring channel of this view's ChannelType, and Initialize attaches that cached
 * channel to the profile. If Initialize runs before ViewAppearing, the profile gets whatever
 * channel was cached earlier, possibly null.
 */
using System.Linq;
using BrabeTia.MvvmApp.Utils;
using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Services;
using SelriRix.Core.ObservableDevice.Transmitter.ConnectionChannel;
using GaltaLio.DataContext;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SmsModeDefaultProfileTransmitterViewModel : SmsModeProfileTransmitterBaseViewModel
    {
        public SmsModeDefaultProfileTransmitterViewModel(IDataContext context, IMemoryMapService memoryMapService)
            : base(context, memoryMapService)
        {
            InitializeGroups();
            AddActions();
        }

        public override void ViewAppearing()
        {
            base.ViewAppearing();

            // SingleOrDefault throws if two channels match; with none it yields null, so _channel
            // stays null.
            _channel = (SmsModeChannel)_context.ObservableDevice.MonitoringChannels.SingleOrDefault(e => e.Type == ChannelType);
        }

        protected override void InitializeGroups()
        {
            base.InitializeGroups();
            // Replaces the base items so this group lists only the profile name.
            _profileGroup.Items = new System.Collections.Generic.List<BrabeTia.MvvmApp.Models.ListModels.ListItemModel> {_profileName};
        }

        public override void Initialize(ConnectionChannelProfileObservable profile)
        {
            var config = _context.CurrentContext.Config;
            Profile = profile;

            // The stored name overwrites the profile's own name before it is copied into the
            // field.
            profile.Name = _memoryMapService.GetParam<TransmitterDefaultProfileName>(config).Value;

            _profileName.Value = profile.Name;
            _profileName.Hint = profile.GetDefaultName;
            _primaryServerPhoneNumber.Value =
                _memoryMapService.GetParam<TransmitterPrimaryServerPhoneNumber>(config).Value;
            Profile.SmsChannel = _channel;
        }

        public override void UpdateContext(IDevice device, bool validates = true)
        {
            // A hidden view writes nothing to the map.
            if (!IsShown)
            {
                return;
            }

            var config = device.Config;
            _memoryMapService.SetParam<TransmitterDefaultProfileName>(config, _profileName.Value);

            // Without an SMS monitoring channel, an empty string is stored instead, clearing the
            // number.
            var smsPriority = _context.ObservableDevice.MonitoringChannels.Any(e => e.Type == ChannelType.Sms)
                ? _primaryServerPhoneNumber.Value
                : string.Empty;

            // The name above is saved even when the phone number fails validation; only the number
            // is skipped.
            if (!validates || ValidatorAssistant.FieldValidates(_primaryServerPhoneNumber))
            {
                _memoryMapService.SetParam<TransmitterPrimaryServerPhoneNumber>(config, smsPriority);
                // Null when ViewAppearing found no matching channel.
                if (_channel != null)
                    _channel.PrimaryServer.PhoneNumber = smsPriority;
            }

            _logger.Info($"{this} updated context");
        }

        protected override void ClearChannelFromMap(IDevice device)
        {
            // Priority 0 together with empty numbers removes the channel's settings.
            _memoryMapService.SetParam<TransmitterSmsPriority>(device.Config, 0);
            _memoryMapService.SetParam<TransmitterPrimaryServerPhoneNumber>(device.Config, string.Empty);
            _memoryMapService.SetParam<TransmitterBackupServerPhoneNumber>(device.Config, string.Empty);
        }
    }
}
