/*
 * Asks the device for its receive buffer size with one blocking command and derives the write size
 * from it. A reply below OsmCommandClient.WriteDataBufferSize, or no reply at all, falls back to
 * that value; otherwise the reported size minus 64 is used.
 */
namespace GaltaLio.Services.OsmCommandClient
{
    public class StepGetBufferSize : OsmCommandClientOperation
    {
        public int Run(OsmCommandClientOperationInterface OsmClient)
        {
            // Stays 0 if the error callback runs, which then falls back to the minimum size.
            var deviceBufferSize = 0;

            var commandPacketBuffer = OsmClient.CommandBuilder.GetDeviceRecvBufferSize();
            OsmClient.Log.Info($"Query for buffer size: {commandPacketBuffer.ToXML()}");

            OsmClient.SendCommandBlocking(commandPacketBuffer, new OsmResponseActions
            {
                OnSuccess = (msg, data) =>
                {
                    OsmClient.Log.Info($"Got buffer size: {msg.ToXML()}");
                    deviceBufferSize = RemoteCommand_GetDeviceRecvBufferSize.GetResponse(msg);
                },
                OnError = (msg, data) =>
                {
                    OsmClient.Log.Error($"Error getting buffer size: {msg.ErrorMessage}");
                    OsmClient.SetTerminate();
                }
            }, false);

            // A reported 1024 that is not below the minimum becomes 960.
            if (deviceBufferSize < OsmCommandClient.WriteDataBufferSize)
            {
                deviceBufferSize = OsmCommandClient.WriteDataBufferSize;
            }
            else
            {
                deviceBufferSize -= 64;
            }

            OsmClient.Log.Info($"Bufer size set to: {deviceBufferSize}");
            return deviceBufferSize;
        }
    }
}
