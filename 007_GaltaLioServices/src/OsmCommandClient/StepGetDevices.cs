/*
 * Reads device records from the panel and returns them as a DevicesSet. It first collects ids
 * through the snap service, then sends one asynchronous read request per id with at most 16
 * unanswered at a time, and adds each reply's device type and sections to the set.
 * SendAndRecieveIdsOSM is handed to the snap service as the transport for the id queries. An error
 * terminates the client, which ends the loop; the method then waits for outstanding replies and
 * returns whatever was gathered without throwing.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Snap;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Utils;

namespace GaltaLio.Services.OsmCommandClient
{
    public class StepGetDevices : OsmCommandClientOperation
    {
        private readonly ISnapService _snapService;

        private readonly OsmCommandClientOperationInterface _osmClient;

        public StepGetDevices(ISnapService snapService, OsmCommandClientOperationInterface client)
        {
            _snapService = snapService;
            _osmClient = client;
        }

        public DevicesSet Run(bool smartsOnly, DeviceModules modules = null)
        {
            _osmClient.Actions.ChangeProgressValue(0);

            // DEVICE_Z ids are fetched when no module filter is given or the filter contains
            // SMART_HOME; otherwise the list is empty.
            var ids = modules == null || modules != null && modules.Contains(DeviceModule.SMART_HOME) 
                ? _snapService.GetDevicesIds(SnapL_DeviceType.DEVICE_Z, SendAndRecieveIdsOSM)
                : new List<uint>();
            var deviceIds = ids.ToList();

            // When not limited to smart devices, DEVICE_h ids come first, followed by the DEVICE_Z
            // ids.
            if (!smartsOnly)
            {
                deviceIds = _snapService.GetDevicesIds(SnapL_DeviceType.DEVICE_h, SendAndRecieveIdsOSM)
                    .Concat(ids)
                    .ToList();
            }

            var devices = new DevicesSet();

            var devicesCount = deviceIds.Count();
            var queued = 0;
            var commandsGot = 0;
            // Window size for unanswered requests.
            var maxQueued = 16;

            // i advances only after a send, so an iteration that finds the window full retries the
            // same id.
            for (var i = 0; i < devicesCount && !_osmClient.IsTerminated(); )
            {
                // In flight equals queued minus successful replies; with 16 queued and none
                // answered, the loop sleeps 5 ms and pumps responses until a reply arrives.
                if (queued - commandsGot >= maxQueued)
                {
                    Thread.Sleep(5);
                    _osmClient.ProcessResponses();
                    continue;
                }

                var deviceId = deviceIds[i];

                var getReadyCommandParameters = new SnapPacket_LR
                {
                    DevicesToReadIds = new[] {deviceId}
                };

                var commandPacket = _osmClient.CommandBuilder.RemoteSnap(getReadyCommandParameters.SerializeToString());
                _osmClient.Log.Info($"Query for device id {deviceId}: " + commandPacket.ToXML());

                // Data carries the id so each reply is attributed to its own device, whatever
                // order replies come in.
                OsmResponseActions respActions =
                   new OsmResponseActions()
                    {
                        Data = deviceId,
                        OnSuccess = (msg, data) =>
                        {
                            // Only success increments this; an error terminates instead, ending
                            // the loop.
                            commandsGot++;
                            var respXml = msg.SendAnyCommandResult;
                            var deviceIdOut = (uint)data;
                            var responsePacket = SnapPacket_L.CreateInstanceFromString(respXml) as SnapPacket_LR;
                            responsePacket.DeserializeFromString(respXml);

                            uint deviceTypeOut;
                            var sections = _snapService.GetSectionsFromReadPacket(responsePacket, deviceIdOut, out deviceTypeOut);

                            devices.Add(deviceTypeOut, sections);
                            _osmClient.Log.Info($"Got device id {deviceIdOut}: " + msg.ToXML());

                            _osmClient.Actions.ChangeProgressValue(
                                Functions.ChangeAsPercent(commandsGot, devicesCount));
                        },

                        OnError = (msg, data) =>
                        {
                            _osmClient.Log.Error($"Error getting device id {data}: " + msg.ErrorMessage);
                            _osmClient.SetTerminate();
                        }
                    };

                _osmClient.SendCommandAsync(commandPacket, respActions);

                queued++;
                i++;
                // Pumps after each send so replies are handled while the queue is still being
                // filled.
                _osmClient.ProcessResponses();
            }

            // Collects the replies still outstanding after the last request was queued.
            _osmClient.WaitForAllProcessed();

            _osmClient.Log.Info("Got devices");
            return devices;
        }

        /// <summary>
        /// Wraps the serialized id-query packet in a remote snap command, runs it synchronously
        /// through RunSingleCommand, and parses the reply text back into a SnapPacket_LL.
        /// </summary>
        private SnapPacket_LL SendAndRecieveIdsOSM(SnapPacket_LL sendPacket)
        {
            var commandPacket = _osmClient.CommandBuilder.RemoteSnap(sendPacket.SerializeToString());
            var senderId = sendPacket.SendingDeviceId;

            var responseData = RunSingleCommand(_osmClient, commandPacket, $"Get Ids from ({senderId})");

            var receivedPacket = SnapPacket_L.CreateInstanceFromString(responseData) as SnapPacket_LL;
            receivedPacket.DeserializeFromString(responseData);
            return receivedPacket;
        }
    }
}
