/*
 * Reads one smart device's sections with a single blocking read request, optionally passing a
 * mode, and returns the sections parsed from the reply. The result starts as an empty list and is
 * replaced only in the success callback, so a transport error, which logs and terminates the
 * client, yields an empty collection. A reply whose Result flag is false has its error code
 * converted to a char and passed to ThrowExceptionFNISTECResult.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Snap;
using GaltaLio.Domain.Snap.Packets;

namespace GaltaLio.Services.OsmCommandClient
{
    public class StepGetSmartDevice : OsmCommandClientOperation
    {
        private readonly ISnapService _snapService;

        private readonly OsmCommandClientOperationInterface _osmClient;

        public StepGetSmartDevice(ISnapService snapService, OsmCommandClientOperationInterface client)
        {
            _snapService = snapService;
            _osmClient = client;
        }

        public ICollection<SectionValue> Run(uint id, int? mode)
        {
            // Returned unchanged when the success callback never runs.
            ICollection<SectionValue> result = new List<SectionValue>();

            _osmClient.Actions.ChangeProgressValue(0);

            var getReadyCommandParameters = new SnapPacket_LR
            {
                DevicesToReadIds = new[] {id},
                Mode = mode
            };

            var commandPacket = _osmClient.CommandBuilder.RemoteSnap(getReadyCommandParameters.SerializeToString());
            _osmClient.Log.Info($"Query for smart device id {id}: " + commandPacket.ToXML());

            OsmResponseActions respActions =
                new OsmResponseActions()
                {
                    Data = id,
                    OnSuccess = (msg, data) =>
                    {
                        var respXml = msg.SendAnyCommandResult;
                        var deviceIdOut = (uint)data;
                        var responsePacket = SnapPacket_L.CreateInstanceFromString(respXml) as SnapPacket_LR;
                        responsePacket.DeserializeFromString(respXml);

                        uint deviceTypeOut;
                        // Sections are parsed and assigned before the Result flag is checked.
                        result = _snapService.GetSectionsFromReadPacket(responsePacket, deviceIdOut, out deviceTypeOut);
                        
                        if (!responsePacket.Result)
                        {
                            ThrowExceptionFNISTECResult(SnapEnumParser.SnapErrorAsChar(responsePacket.ErrorCode));
                        }

                        _osmClient.Log.Info($"Got smart device id {deviceIdOut}: " + msg.ToXML());
                
                        // A single reply completes the step, so progress goes straight from 0 to
                        // 100.
                        _osmClient.Actions.ChangeProgressValue(100);
                    },

                    OnError = (msg, data) =>
                    {
                        _osmClient.Log.Error($"Error getting smart device id {data}: " + msg.ErrorMessage);
                        _osmClient.SetTerminate();
                    }
                };

            // Passing false leaves failures to the callbacks; the bool return is ignored.
            _osmClient.SendCommandBlocking(commandPacket, respActions, false);

            return result;
        }
    }
}
