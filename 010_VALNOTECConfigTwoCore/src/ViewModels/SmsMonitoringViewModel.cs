/*
 * SMS variant of the monitoring page. An event counts as selected when its IsSms flag is set, and
 * synchronizing writes the checkbox state into that flag. On a new configuration it rebuilds the
 * base tree and loads the SMS encryption key parameter, and UpdateContext writes the key back into
 * a device's configuration. The page is visible only when the device has an SMS monitoring
 * channel.
 */
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Services;
using GaltaLio.DataContext;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using MvvmCross.IoC;
using MvvmCross.Plugin.Messenger;
using System;
using System.Linq;
using AppCore.Messenger;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Models;
using VALNOTEC.Config.Two.Core.Utils;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SmsMonitoringViewModel : MonitoringViewModelBase, IContextUpdater
    {
        private readonly IMemoryMapService _memoryMapService;

        public override string Title => Resource.SmsMonitoring;

        protected override Func<CpxMonitoringEventModel, bool> IsEventSelected => e => e.IsSms;
        protected override Action<SetMonitoringEventModel> SetEvent => e =>
        {
            if(e.MonitoringEventModel is CpxMonitoringEventModel eventModel)
                eventModel.IsSms = e.IsSelected;
        };

        protected override MonitoringType Type => MonitoringType.Sms;

        public SmsMonitoringViewModel(IDataContext context, IMemoryMapService memoryMapService) : base(context)
        {
            _memoryMapService = memoryMapService;
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize));
        }

        protected override void Initialize(NewConfigurationMessage message)
        {
            // Initializing stays true through the base setup and key loading, so setting
            // SelectedItem below does not open the key dialog.
            Initializing = true;
            base.Initialize(message);
            var config = _context.CurrentContext.Config;
            var valnotecEncryptionKey = _memoryMapService.GetParam<CpxSmsEncryptionKey>(config).Value;
            // A stored key equal to DefaultKey shows as Factory with an empty custom value. Any
            // other stored key shows as Custom and is kept as the custom value.
            EncryptionKeyValue = valnotecEncryptionKey == DefaultKey ? string.Empty : valnotecEncryptionKey;
            EncryptionKey.SelectedItem =  valnotecEncryptionKey == DefaultKey ? Resource.Factory : Resource.Custom ;
            Initializing = false;
        }

        public override void ViewAppearing()
        {
            base.ViewAppearing();
            // Visibility is set after the base refresh, so the page appears only while an SMS
            // channel is configured.
            IsVisible = _context.ObservableDevice.MonitoringChannels.Any(e => e.Type == GaltaLio.Domain.Monitoring.ChannelType.Sms);
        }

        public void UpdateContext(GaltaLio.Domain.Device.IDevice device, bool validates = true)
        {
            // An empty custom value means the factory key, so DefaultKey is written in its place.
            var encryptionKey = EncryptionKeyValue == string.Empty
                ? DefaultKey
                : EncryptionKeyValue;

            _memoryMapService.SetParam<CpxSmsEncryptionKey>(device.Config, encryptionKey);
            _logger.Info($"{this} updated context");
        }
    }
}
