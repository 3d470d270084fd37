/*
 * Replaces the siren (wireless output) list on a CP-type device in the same pattern as the keyfob
 * step: one blocking delete-all, then one asynchronous add per siren, with at most five in flight.
 * Response handlers decrement the shared queued counter, and an error response sets terminate,
 * which halts further sends. No read-back check follows the adds.
 */
using GaltaLio.Domain;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using System.Threading;
using GaltaLio.Utils;
using System.Collections.Generic;

namespace GaltaLio.Services.OsmCommandClient
{
	public class StepSendSirens: OsmCommandClientOperation
	{
		public void Run(OsmCommandClientOperationInterface OsmClient, IDevice device)
		{
			// Should only sent sirens if CP (with radio built-in)
			if (!(device is ICpxDevice))
				return;
			var sirens = (device as ICpxDevice).WirelessOutputs;

			// Raised after each send and lowered only inside the success or error callbacks, so a
			// response that never arrives keeps its slot occupied.
			int queued = 0;
			var count = sirens.Count;
			OsmClient.Log.Info("Sending sirens (" + count.ToString() + ")");

			//
			// First remove all sirens
			//
			var msg = OsmClient.CommandBuilder.CpDelSirensAll();
			OsmClient.Log.Info("Removing all sirens: " + msg.ToXML());
			var respActs = new OsmResponseActions()
			{
				OnSuccess = (r, data) =>
				{
					OsmClient.Log.Info("All sirens removed: " + r.ToXML());
				},
				OnError = (r, data) =>
				{
					OsmClient.Log.Error("Error removing all sirens: " + r.ErrorMessage);
					OsmClient.SetTerminate();
				}
			};
			// On error the terminate flag is set, so the loop ends before any siren is added.
			OsmClient.SendCommandBlocking(msg, respActs, true);

			//
			// Next add all sirens
			//
			var serialNumbers = new List<string>();
			foreach (var siren in sirens)
			{
				if (OsmClient.IsTerminated())
					break;

				// Don't send too many at a time, wait for old ones to complete before continuing
				while (queued > 4)
				{
					// Blocks the sixth add until a callback brings queued back to 4; a terminate
					// seen here returns at once, skipping the final wait.
					OsmClient.ProcessResponses();
					if (OsmClient.IsTerminated())
						return;
					Thread.Sleep(20);
				}

				// Build and queue the command
				var serial = ("" + siren.Id + ":" + Functions.WirelessDeviceSerialNumberToString(siren.WirelessDevice.SerialNumber, false));
				serialNumbers.Add(serial);
				msg = OsmClient.CommandBuilder.CpAddSiren(serial);

				OsmClient.Log.Info("Adding Siren: " + msg.ToXML());

				respActs = new OsmResponseActions()
				{
					Data = msg.msg,
					OnSuccess = (m, data) =>
					{
						if (RemoteCommand_CpAddWireless.ResponseOk(data as OsmMessage, m))   // ignore version message
							OsmClient.Log.Info("Added siren: " + m.ToXML());
						else
							OsmClient.Log.Error("Error adding siren: " + m.ToXML());
						queued--;
					},
					OnError = (r, data) =>
					{
						OsmClient.Log.Error("Error adding siren: " + r.ErrorMessage);
						OsmClient.SetTerminate();
						// Decremented even on error so the throttle loop is not left waiting on a
						// slot; the terminate flag then stops the outer loop.
						queued--;
					}
				};
				OsmClient.SendCommandAsync(msg, respActs);
				queued++;
			}

			// Wait for replies before returning
			if (!OsmClient.IsTerminated())
			{
				// Skipped after a terminate; otherwise the step does not return until
				// WaitForAllProcessed returns.
				OsmClient.WaitForAllProcessed();
			}
		}
	}
}
