/*
 * Shows the monitoring events sent by SMS and the SMS encryption key. Checkboxes start from each
 * event's IsSms flag and write back to it. On each NewConfigurationMessage the base tree is
 * rebuilt and the key is read from the memory map. UpdateContext writes the key to the device
 * config, turning an empty value back into DefaultKey.
 */
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Resources;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Models;
using MvvmCross.Plugin.Messenger;
using System;
using System.Linq;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class TransmitterSmsMonitoringViewModel : TransmitterMonitoringViewModelBase, IContextUpdater
    {
        private readonly IMemoryMapService _memoryMapService;

        public override string Title => Resource.SmsMonitoring;

        /// <summary>
        /// A checkbox starts checked when its event already has SMS enabled.
        /// </summary>
        protected override Func<TransmitterMonitoringEventModel, bool> IsEventSelected => e => e.IsSms;
        /// <summary>
        /// Copies the checkbox state into the event's IsSms flag; models of any other type are
        /// ignored.
        /// </summary>
        protected override Action<SetMonitoringEventModel> SetEvent => e =>
        {
            var transmitterMonitoringEventModel = e.MonitoringEventModel as TransmitterMonitoringEventModel;
            if (transmitterMonitoringEventModel == null)
            {
                return;
            }
            transmitterMonitoringEventModel.IsSms = e.IsSelected;
        };
        protected override MonitoringType Type => MonitoringType.Sms;

        public TransmitterSmsMonitoringViewModel(IDataContext context, IMemoryMapService memoryMapService) : base(context)
        {
            _memoryMapService = memoryMapService;
            // Each new configuration rebuilds this screen through the Initialize override.
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize, MvxReference.Strong));
        }

        protected override void Initialize(NewConfigurationMessage message)
        {
            // Keeps the combo's change action from opening the key dialog while the loaded key
            // selects Factory or Custom.
            Initializing = true;
            base.Initialize(message);
            var config = _context.CurrentContext.Config;
            var key = _memoryMapService.GetParam<TransmitterSmsEncryptionKey>(config).Value;
            // The factory key shows as Factory with an empty custom value; any other stored key
            // shows as Custom with its text.
            EncryptionKeyValue = key == DefaultKey ? string.Empty : key;
            EncryptionKey.SelectedItem = key == DefaultKey ? Resource.Factory : Resource.Custom;
            Initializing = false;
        }

        public override void ViewAppearing()
        {
            base.ViewAppearing();
            // The screen is shown only with the Valnotec OSM protocol and at least one SMS
            // channel exists.
            IsVisible = _context.ObservableDevice.ProtocolType == MonitoringStationProtocolType.ValnotecOsm &&
                                _context.ObservableDevice.MonitoringChannels.Any(e => e.Type == ChannelType.Sms);
        }

        #region IContextUpdater
        public void UpdateContext(IDevice device, bool validates = true)
        {
            // An empty custom value means Factory, so DefaultKey is written in its place.
            var localKey = EncryptionKeyValue == string.Empty ? DefaultKey : EncryptionKeyValue;
            _memoryMapService.SetParam<TransmitterSmsEncryptionKey>(device.Config, localKey);
            _logger.Info($"{this} updated context");
        }
        #endregion
    }
}
