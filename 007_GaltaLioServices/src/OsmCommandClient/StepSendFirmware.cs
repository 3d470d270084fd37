using System;
using GaltaLio.Utils;

namespace GaltaLio.Services.OsmCommandClient
{
    /// <summary>
    /// Sends the firmware image in frames of the unit's buffer size, the last with the end flag.
    /// </summary>
    public class StepSendFirmware : OsmCommandClientOperation
    {
        public bool Run(OsmCommandClientOperationInterface OsmClient, byte[] firmware)
        {
            return SendFrames(OsmClient, firmware, OsmClient.CommandBuilder.SetDataFirmware, "firmware");
        }

        /// <summary>
        /// Each frame waits for its answer; an error answer stops the transfer and returns false.
        /// </summary>
        public bool SendFrames(OsmCommandClientOperationInterface OsmClient, byte[] data, Func<byte[], int, int, bool, OsmPacket> frameCommand, string name)
        {
            var frameSize = new StepGetBufferSize().Run(OsmClient);
            OsmClient.Actions.ChangeProgressValue(0);

            for (var begin = 0; begin < data.Length && !OsmClient.IsTerminated(); begin += frameSize)
            {
                var end = Math.Min(begin + frameSize, data.Length);
                var command = frameCommand(data, begin, end, end == data.Length);
                OsmClient.Log.Info($"Sending {name} frame 0x{begin:X4}-0x{end:X4}");
                OsmClient.SendCommandBlocking(command, new OsmResponseActions
                {
                    OnSuccess = (msg, d) => OsmClient.Actions.Alive(),
                    OnError = (msg, d) =>
                    {
                        OsmClient.Log.Error($"Error sending {name} frame: " + msg.ErrorMessage);
                        OsmClient.SetTerminate();
                    }
                }, false);
                OsmClient.Actions.ChangeProgressValue(Functions.ChangeAsPercent(end, data.Length));
            }

            return !OsmClient.IsTerminated();
        }
    }
}
