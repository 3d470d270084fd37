using System.Text;
using GaltaLio.Resources;
using GaltaLio.Utils;
using Xunit;

namespace Core.Tests
{
    public class ResourcesTests
    {
        [Fact]
        public void StringsAndAssetsLoadThroughDesignerClasses()
        {
            Assert.Equal("Partition 3", string.Format(Resource.PartitionDefaultNameTemplate, 3));
            Assert.Contains("<XmlDeviceEvents>", Assets.Events_CPX);
            Assert.Equal("PNG", Encoding.ASCII.GetString(Assets.NoneImage, 1, 3));
            Assert.StartsWith("<svg", Encoding.ASCII.GetString(Assets.SVG_Home));
        }

        [Fact]
        public void CpxEventListLoadsIntoTheEventCatalogue()
        {
            var events = new GaltaLio.Domain.Device.Events.XmlDeviceEvents();
            events.Deserialize(Assets.Events_CPX, new GaltaLio.Domain.Device.CpxDevice.Models.Cpx300w());
            var list = events.EventsLists[events.EventClassIndex[GaltaLio.Domain.Monitor.MonitorEventClass.Event]];
            Assert.Contains(list.EventTypes, t => t.Type == 30 && t.Code == "POWER_OUT_FAILURE");
            Assert.Equal("MonitorEvent_Category_", events.GetSetting("ResourceCategoryPrefix"));
        }

        [Fact]
        public void BlankTemplateBecomesANewDevice()
        {
            var text = new string(System.Array.ConvertAll(Assets.blank_cpx300w, b => (char)b));
            var device = new GaltaLio.Services.DeviceService(null, null, null, null)
                .DeserializeDevice(GaltaLio.Domain.Device.DeviceType.CPX300W, text);
            var cpx = Assert.IsType<GaltaLio.Domain.Device.CpxDevice.Models.Cpx300w>(device);
            Assert.Equal(device.Counts.Partitions, cpx.Partitions.Count);
            Assert.Equal(device.Counts.WiredInputs, device.WiredInputs.Count);
            Assert.Equal(GaltaLio.Domain.Device.DeviceType.CPX300W, device.Config.DeviceType);
            Assert.Equal("blank_cpx300w", device.Properties.BlankFileName);
        }

        [Fact]
        public void EnumDescriptionIsLookedUpAsResourceKey()
        {
            Assert.Equal(Resource.WiredOutputs, GroupType.WiredOutput.EnumDescriptionToString());
        }
    }
}
