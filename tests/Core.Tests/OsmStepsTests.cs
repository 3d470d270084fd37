using System.Linq;
using GaltaLio.Domain.Connection;
using GaltaLio.Services.OsmCommandClient;
using GaltaLio.Utils;
using Xunit;

namespace Core.Tests
{
    public class OsmStepsTests
    {
        [Fact]
        public void ConfigurationIsReadInFramesUpToThePoolEndOfItsHeader()
        {
            // A 300-byte map whose header (pool end, big-endian at offset 12) says 300; 400 bytes on the unit.
            var unit = Enumerable.Range(0, 400).Select(i => (byte)i).ToArray();
            unit[12] = 0; unit[13] = 0; unit[14] = 0x01; unit[15] = 0x2C;

            // The unit answers a raw read with the request's header and the bytes asked for.
            void Answer(OsmPacket packet, OsmResponseActions actions)
            {
                var query = OsmMessage.GetAnyCommand(packet.msg.DeviceCommand);
                var reply = packet.msg.DeviceCommand.Substring(0, 22) + unit.ToHexString((int)query.iBegin, (int)(query.iEnd - query.iBegin));
                actions.OnSuccess(new OsmMessage { SendAnyCommandResult = reply }, actions.Data);
            }
            var client = new OsmCommandClientOperationInterface
            {
                CommandBuilder = new OsmRemoteCommandBuilder("analyzer", "1", OsmDeviceType.None, 1),
                Actions = new OsmClientActions(),
                SendCommandAsync = Answer,
                SendCommandBlocking = (packet, actions, throwException) => { Answer(packet, actions); return true; },
            };

            var memory = new StepGetConfiguration(client).Run(128, 2);

            Assert.Equal(unit.Take(300), memory);
        }
    }
}
