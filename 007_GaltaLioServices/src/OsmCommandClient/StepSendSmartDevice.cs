/*
 * Writes one smart device's sections to the panel with a single blocking write packet built by the
 * snap service. The success callback parses the reply as a write packet and passes a false
 * Result's error code, converted to a char, to ThrowExceptionFNISTECResult. A transport error only
 * logs and terminates the client.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Snap;
using GaltaLio.Domain.Snap.Packets;

namespace GaltaLio.Services.OsmCommandClient
{
    public class StepSendSmartDevice : OsmCommandClientOperation
    {
        private readonly ISnapService _snapService;
        private readonly OsmCommandClientOperationInterface _osmClient;

        public StepSendSmartDevice(ISnapService snapService, OsmCommandClientOperationInterface client)
        {
            _snapService = snapService;
            _osmClient = client;
        }

        public void Run(ICollection<SectionValue> deviceSections)
        {
            _osmClient.Actions.ChangeProgressValue(0);

            var writePacket = _snapService.GetWritePacketForSmartDevice(deviceSections);
            var commandPacket = _osmClient.CommandBuilder.RemoteSnap(writePacket.SerializeToString());
            _osmClient.Log.Info("Updating smart device: " + commandPacket.ToXML());

            var respActionsSend = new OsmResponseActions
            {
                Data = commandPacket.msg,
                OnSuccess = (msg, data) =>
                {
                    _osmClient.Log.Info("Updated smart device: " + msg.ToXML());
                    // Progress is set to 100 before the Result check and again after it passes.
                    _osmClient.Actions.ChangeProgressValue(100);

                    var respXml = msg.SendAnyCommandResult;

                    var packetWrite = SnapPacket_L.CreateInstanceFromString(respXml) as SnapPacket_LW;
                    packetWrite.DeserializeFromString(respXml);

                    // A rejected write skips the second log line and the repeated progress update.
                    if(packetWrite.Result == false)
                    {
                        ThrowExceptionFNISTECResult(SnapEnumParser.SnapErrorAsChar(packetWrite.ErrorCode));
                    }

                    _osmClient.Log.Info("Updated smart device: " + msg.ToXML());
                    _osmClient.Actions.ChangeProgressValue(100);
                },
                OnError = (msg, data) =>
                {
                    _osmClient.Log.Error("Error updating smart device: " + msg.ErrorMessage);
                    _osmClient.SetTerminate();
                }
            };

            // Passing false leaves failures to the callbacks; the bool return is ignored.
            _osmClient.SendCommandBlocking(commandPacket, respActionsSend, false);
        }
    }
}
