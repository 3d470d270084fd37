using System;
using System.Linq;
using BrabeTia.MvvmApp.Models.ListModels;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Models.MonitoringEvent;
using VALNOTEC.Config.Two.Core.ViewModels;
using Xunit;

namespace Core.Tests
{
    // The events of a monitoring page name the control they belong to: no two inputs' events read the same.
    public partial class SettingsPagesTests
    {
        [Theory]
        [InlineData(DeviceType.CPX300W, typeof(TcpIpMonitoringViewModel))]
        [InlineData(DeviceType.WX2NB, typeof(TransmitterTcpIpMonitoringViewModel))]
        public void EachInputsEventOnAMonitoringPageReadsApart(DeviceType type, Type pageType)
        {
            NewConfiguration(type);
            var page = Open(pageType);
            var events = (ListItemModel)page.GetType().GetProperty("EventsGroup").GetValue(page);
            var texts = All(new[] { events })
                .Where(i => i.ExtraData is MonitoringEventModelBase e && e.DeviceEvent.EventType == MonitoringEventType.InputArm)
                .Select(i => i.Text).ToList();
            Assert.True(texts.Count > 1);
            Assert.Equal(texts.Count, texts.Distinct().Count());
        }
    }
}
