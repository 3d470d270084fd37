/*
 * Writes the wireless devices held by a CPX device model to the panel. RunRemove sends one
 * blocking command that clears all devices of a type. RunSend queues one write per remote
 * controller and smart tag (DEVICE_U) or per wireless input and output (DEVICE_R), keeping at most
 * five unanswered and numbering packets from 1. Each reply is checked by the snap service: a
 * device database error triggers a blocking defragment command, and other failures or transport
 * errors terminate the client. RunSend returns right after queuing the last write without waiting
 * for outstanding replies.
 */
using System.Collections.Generic;
using System.Threading;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Domain.Snap;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.SmartTag;
using GaltaLio.Exceptions;
using GaltaLio.Utils;

namespace GaltaLio.Services.OsmCommandClient
{
    public class StepSendDevices : OsmCommandClientOperation
    {
        private readonly ISnapService _snapService;

        private readonly OsmCommandClientOperationInterface _osmClient;

        /// <summary>
        /// Only used by RunSend, and only when it is an ICpxDevice.
        /// </summary>
        private readonly IDevice _device;

        public StepSendDevices(ISnapService snapService, OsmCommandClientOperationInterface client, IDevice device)
        {
            _snapService = snapService;
            _osmClient = client;
            _device = device;
        }

        /// <summary>
        /// Errors terminate the client but are not thrown, so callers should check IsTerminated
        /// afterwards.
        /// </summary>
        public void RunRemove(SnapL_DeviceType deviceType)
        {
            _osmClient.Log.Info($"Removing devices");
            
            var removeAllDevicesPacket = new SnapPacket_LG
            {
                DeviceType = deviceType
            };
            var commandPacketRemoveAll = _osmClient.CommandBuilder.RemoteSnap(removeAllDevicesPacket.SerializeToString());
            _osmClient.Log.Info($"Removing all devices: {commandPacketRemoveAll.ToXML()}");

            var respActionsRemoveAll = new OsmResponseActions
            {
                OnSuccess = (msg, data) =>
                {
                    _osmClient.Log.Info($"All devices removed: {msg.ToXML()}");
                },

                OnError = (msg, data) =>
                {
                    _osmClient.Log.Error($"Error removing all devices: {msg.ErrorMessage}");
                    _osmClient.SetTerminate();
                }
            };

            _osmClient.SendCommandBlocking(commandPacketRemoveAll, respActionsRemoveAll, false);
        }

        public void RunSend(SnapL_DeviceType deviceType)
        {
            var cpxDevice = _device as ICpxDevice;
            // A device that is not a CPX device has nothing to send.
            if (cpxDevice == null)
            {
                return;
            }

            // Holds mixed item types; each is matched to its packet builder below.
            var addedDevices = new List<object>();

            switch (deviceType)
            {
                case SnapL_DeviceType.DEVICE_U:
                    addedDevices.AddRange(cpxDevice.RemoteControllers);
                    addedDevices.AddRange(cpxDevice.SmartTags);

                    break;

                case SnapL_DeviceType.DEVICE_R:
                    addedDevices.AddRange(cpxDevice.WirelessInputs);
                    addedDevices.AddRange(cpxDevice.WirelessOutputs);

                    break;

                // Other device types are not written by this step.
                case SnapL_DeviceType.DEVICE_o:
                case SnapL_DeviceType.DEVICE_Z:
                default:
                    return;
            }

            var devicesCount = addedDevices.Count;

            _osmClient.Log.Info($"Sending devices ({devicesCount})");

            var queued = 0;
            var devicesSend = 0;
            // Sequence argument passed to each packet builder; it starts at 1 and rises by one per
            // built packet.
            var inSc = 1;
            foreach (var device in addedDevices)
            {
                if (_osmClient.IsTerminated())
                {
                    return;
                }

                // Throttle: with 5 queued and none answered, it pumps every 20 ms until a success
                // callback lowers queued to 4.
                while (queued > 4)
                {
                    if (_osmClient.IsTerminated())
                    {
                        return;
                    }

                    _osmClient.ProcessResponses();
                    Thread.Sleep(20);
                }

                // Fallback kept when an item matches none of the four interfaces; only matched
                // items advance inSc.
                var writePacket = new SnapPacket_LW();

                // The first matching interface wins, so check order matters for an object
                // implementing several.
                var wirelessInput = device as IWirelessInput;
                if (wirelessInput != null)
                    writePacket = _snapService.GetWritePacketForWirelessInput(wirelessInput, inSc++);
                else
                {
                    var wirelessOutput = device as ICpxWirelessOutput;
                    if (wirelessOutput != null)
                        writePacket = _snapService.GetWritePacketForWirelessOutput(wirelessOutput, inSc++);
                    else
                    {
                        var remoteController = device as IRemoteController;
                        if (remoteController != null)
                            writePacket = _snapService.GetWritePacketForRemoteController(remoteController, inSc++);
                        else
                        {
                            var smartTag = device as ISmartTag;
                            if (smartTag != null)
                                writePacket = _snapService.GetWritePacketForSmartTag(smartTag, inSc++);
                        }
                    }
                }

                var commandPacket = _osmClient.CommandBuilder.RemoteSnap(writePacket.SerializeToString());
                _osmClient.Log.Info("Adding device: " + commandPacket.ToXML());

                // Data carries the raw command message back to the callbacks.
                var respActionsSend = new OsmResponseActions
                {
                    Data = commandPacket.msg,
                    OnSuccess = (msg, data) =>
                    {
                        _osmClient.Log.Info($"Response for adding device: {msg.ToXML()}");

                        var respXml = msg.SendAnyCommandResult;
                        var packetWrite = SnapPacket_L.CreateInstanceFromString(respXml) as SnapPacket_LW;
                        packetWrite.DeserializeFromString(respXml);

                        try
                        {
                            // Throws when the write packet reports a failure.
                            _snapService.CheckSnapLPacketResult(packetWrite);
                        }
                        catch(DeviceDatabaseException)
                        {
                            // If defragmenting succeeds, the exception is dropped and the write
                            // counts as done; it is not resent here.
                            if (TryDefragmentDatabase() == false)
                            {
                                throw;
                            }
                        }
                        catch
                        {
                            _osmClient.SetTerminate();
                            throw;
                        }

                        // Reached only after a successful check, so a failed reply never frees its
                        // throttle slot and the wait loop exits only through termination.
                        queued--;
                        _osmClient.Actions.ChangeProgressValue(
                            Functions.ChangeAsPercent(++devicesSend, devicesCount));
                    },
                    OnError = (msg, data) =>
                    {
                        _osmClient.Log.Error("Error adding device: " + msg.ErrorMessage);
                        _osmClient.SetTerminate();
                    }
                };

                _osmClient.SendCommandAsync(commandPacket, respActionsSend);

                queued++;
            }
        }

        /// <summary>
        /// Sends a defragment packet with one blocking command and returns the Result from the
        /// reply. A transport error terminates the client and returns false. If neither callback
        /// runs, the initial true is returned.
        /// </summary>
        private bool TryDefragmentDatabase()
        {
            var removeAllDevicesPacket = new SnapPacket_LF();
            var commandPacketRemoveAll = _osmClient.CommandBuilder.RemoteSnap(removeAllDevicesPacket.SerializeToString());

            _osmClient.Log.Info($"Defragmenting database");

            bool defragmentResponse = true;

            var respActionsRemoveAll = new OsmResponseActions
            {
                Data = commandPacketRemoveAll.msg,
                OnSuccess = (msg, data) =>
                {
                    _osmClient.Log.Info($"Response for adding device: {msg.ToXML()}");

                    var respXml = msg.SendAnyCommandResult;
                    var packetWrite = SnapPacket_L.CreateInstanceFromString(respXml) as SnapPacket_LF;
                    packetWrite.DeserializeFromString(respXml);

                    defragmentResponse = packetWrite.Result;
                },
                OnError = (msg, data) =>
                {
                    _osmClient.SetTerminate();
                    defragmentResponse = false;
                }
            };

            _osmClient.SendCommandBlocking(commandPacketRemoveAll, respActionsRemoveAll, false);

            return defragmentResponse;
        }
    }
}
