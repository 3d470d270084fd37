/*
 * Replaces the detector list on a CPX device and checks the result. It first deletes all detectors
 * with a blocking send. It then queues one add per wireless input asynchronously, with at most
 * five unanswered at a time. Any error callback sets the terminate flag, which stops further adds
 * and skips verification. Otherwise the step waits for all responses, reads the list back and
 * compares it with the sent entries, logging the outcome.
 */
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Utils;

using System.Collections.Generic;
using System.Threading;

using static GaltaLio.Services.OsmCommandClient.OsmCommandClientOperation;

namespace GaltaLio.Services.OsmCommandClient
{
    public class StepSendWirelessDetectors : OsmCommandClientOperation
    {

        public void Run(OsmCommandClientOperationInterface OsmClient, IDevice device)
        {
            // Any other device is left untouched and nothing is logged.
            if (!(device is ICpxDevice))
            {
                return;
            }
            Domain.Device.CpxDevice.ICpxDevice cpxDevice = device as Domain.Device.CpxDevice.ICpxDevice;
            ICollection<WirelessInput> dets = cpxDevice.WirelessInputs;
            int devicesTotal = dets.Count;
            OsmClient.Log.Info("Sending detectors (" + devicesTotal + ")");

            //clear all detectors
            OsmPacket osmpacket = OsmClient.CommandBuilder.CpDelDetectorsAll();
            OsmClient.Log.Info("Removing all detectors: " + osmpacket.ToXML());
            OsmResponseActions actions = new OsmResponseActions
            {
                OnSuccess = (msg, data) => OsmClient.Log.Info("All detectors removed: " + msg.ToXML()),
                OnError = (msg, data) =>
                {
                    OsmClient.Log.Error("Error removing all detectors: " + msg.ErrorMessage);
                    OsmClient.SetTerminate.Invoke();
                }
            };
            // If this fails, OnError sets terminate and the loop below breaks on its first pass,
            // so no adds are sent.
            OsmClient.SendCommandBlocking.Invoke(osmpacket, actions, false);

            //send detectors
            List<string> devicesAdded = new List<string>();
            // Incremented after each async send and decremented only by a success callback; error
            // callbacks terminate instead of decrementing.
            int queued = 0;
            foreach (WirelessInput device0 in dets)
            {
                if (OsmClient.IsTerminated.Invoke())
                {
                    break;
                }
                // At most five adds are in flight at once; responses are pumped every 20 ms until
                // a success handler lowers the count or the operation is terminated.
                while (queued > 4 && !OsmClient.IsTerminated.Invoke())
                {
                    OsmClient.ProcessResponses.Invoke();
                    Thread.Sleep(20);
                }
                // The entry is the Id, a colon, then the serial string; for example, Id 3 gives
                // "3:" plus the serial. The same text is kept in devicesAdded for verification.
                string detectorStrInfo = device0.Id + ":" + Functions.WirelessDeviceSerialNumberToString(device0.WirelessDevice.SerialNumber, false);
                devicesAdded.Add(detectorStrInfo);
                osmpacket = OsmClient.CommandBuilder.CpAddDetector(detectorStrInfo);
                OsmClient.Log.Info("Adding detector: " + osmpacket.ToXML());
                // Data carries the sent message back into OnSuccess, so ResponseOk can compare its
                // DeviceCommand with the reply.
                actions = new OsmResponseActions
                {
                    Data = osmpacket.msg,
                    OnSuccess = (msg, data) =>
                    {
                        if (RemoteCommand_CpAddWireless.ResponseOk(data as OsmMessage, msg))
                        {
                            OsmClient.Log.Info("Added detector: " + msg.ToXML());
                        }
                        else
                        {
                            OsmClient.Log.Error("Error adding detector: " + msg.ToXML());
                        }
                        // Decremented even when ResponseOk fails, so a rejected add is only logged
                        // and the loop keeps going.
                        queued--;
                    },
                    OnError = (msg, data) =>
                    {
                        OsmClient.Log.Error("Error adding detector: " + msg.ErrorMessage);
                        OsmClient.SetTerminate.Invoke();
                    }
                };
                OsmClient.SendCommandAsync.Invoke(osmpacket, actions);
                queued++;
            }

            //verify
            if (!OsmClient.IsTerminated.Invoke())
            {
                // Outstanding adds are waited for before the list is read back.
                OsmClient.WaitForAllProcessed();
                OsmClient.Log.Info("Verify detectors");
                StepGetDevicesClassic stepGetDevices = new StepGetDevicesClassic();
               string cmdAnswer = stepGetDevices.Run(OsmClient);
                // Order on the device does not matter, but each sent entry must appear exactly
                // once; a mismatch is logged with both lists and does not terminate.
                if (RemoteCommand_CpGetItems.ListsEqual(devicesAdded, cmdAnswer))
                {
                    OsmClient.Log.Info("Detectors verified ok");
                }
                else
                {
                    OsmClient.Log.Error("Error verifying detectors - all added: " + string.Join(",", devicesAdded.ToArray()));
                    OsmClient.Log.Error("Error verifying detectors - on device: " + cmdAnswer);
                }
            }

        }
    }
}
