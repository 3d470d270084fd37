using System.IO;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.History;
using GaltaLio.Utils;

namespace GaltaLio.Services.OsmCommandClient
{
    /// <summary>
    /// Reads the event history ring page by page, newest first: from the page being written
    /// backwards, until a page holds no page mark or OnHistorySectorReceived asks to stop.
    /// </summary>
    public class StepGetHistory : OsmCommandClientOperation
    {
        public void Run(OsmCommandClientOperationInterface OsmClient, IDevice device, int multiPackets)
        {
            var reader = new StepGetConfiguration(OsmClient);
            var begin = reader.GetAttribute(DeviceInfo.ScmdIdEfifoBegin);
            var end = reader.GetAttribute(DeviceInfo.ScmdIdEfifoEnd);
            var pageSize = OsmClient.Actions.GetEfifoSyslogPageSize(reader.GetAttribute(DeviceInfo.ScmdIdEfifoVersion));
            if (pageSize == 0 || end <= begin)
            {
                throw new OsmClientException("Unknown history layout");
            }

            var pagesCount = (int)((end - begin) / pageSize);
            OsmClient.Actions.OnHistoryInfoReceived(new HistoryInfo(begin, end, begin, end, pagesCount));
            var writeIndex = (int)(OsmClient.DeviceAttributes.Value(DeviceInfo.EFIFO_ARCHIVE_WRITE_INDEX) % pagesCount);

            for (var i = 0; i < pagesCount && !OsmClient.IsTerminated(); i++)
            {
                var address = (int)(begin + (uint)((writeIndex + pagesCount - i) % pagesCount) * pageSize);
                var data = new byte[pageSize];
                reader.ReadRange(OsmClient.CommandBuilder.GetHistoryData, data, address, address, address + (int)pageSize, (int)device.Properties.Hardware.RecvBufferSize, multiPackets);

                var sector = new HistoryLogicalSector { Device = device.Type, RawData = data };
                using (var binaryReader = new BinaryReader(new MemoryStream(data)))
                {
                    sector.Deserialize(binaryReader);
                }

                OsmClient.Actions.ChangeProgressValue(Functions.ChangeAsPercent(i + 1, pagesCount));
                if (sector.PageData == null || !OsmClient.Actions.OnHistorySectorReceived(sector))
                {
                    break;
                }
            }

            OsmClient.Actions.ChangeProgressValue(100);
            OsmClient.Log.Info("Got history");
        }
    }
}
