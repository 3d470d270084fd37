/*
 * Replaces the keyfob list on a CP-type device: one blocking command deletes every keyfob, then
 * one asynchronous add command is sent per remote controller, with the number in flight capped.
 * Each add's response handlers log the outcome and decrement the shared queued counter. An error
 * response sets the client's terminate flag, which stops further sending. If nothing terminated,
 * the step waits, reads the keyfobs back through StepGetKeyfobs and compares them with the serials
 * it sent.
 */
using GaltaLio.Domain;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using System.Threading;
using GaltaLio.Utils;
using System.Collections.Generic;

namespace GaltaLio.Services.OsmCommandClient
{
	public class StepSendKeyfobs: OsmCommandClientOperation
	{
		public void Run(OsmCommandClientOperationInterface OsmClient, IDevice device)
		{
			// Should only sent keyfobs if CP (with radio built-in)
			if (!(device is ICpxDevice))
				return;
			var remotes = (device as ICpxDevice).RemoteControllers;

			// Count of add commands sent whose response handler has not yet run; only the two
			// callbacks below decrement it.
			int queued = 0;
			var count = remotes.Count;
			OsmClient.Log.Info("Sending remotes (" + count.ToString() + ")");

			//
			// First remove all remote controllers
			//
			var msg = OsmClient.CommandBuilder.CpDelKeyfobsAll();
			OsmClient.Log.Info("Removing all remotes: " + msg.ToXML());
			var respActs = new OsmResponseActions()
			{
				OnSuccess = (r, data) =>
				{
					OsmClient.Log.Info("All remotes removed: " + r.ToXML());
				},
				OnError = (r, data) =>
				{
					OsmClient.Log.Error("Error removing all remotes: " + r.ErrorMessage);
					OsmClient.SetTerminate();
				}
			};
			// A failure here sets terminate, so the loop below breaks at its first check and no
			// remote is added.
			OsmClient.SendCommandBlocking(msg, respActs, true);

			//
			// Add all remotes next
			//
			var serialNumbers = new List<string>();
			foreach (var remote in remotes)
			{
				if (OsmClient.IsTerminated())
					break;

				// Don't send too many at a time, wait for old ones to complete before continuing
				while (queued > 4)
				{
					// With the cap at queued > 4, up to five adds are in flight; the sixth waits
					// here, polling every 20 ms until a callback brings queued down to 4.
					// Returning on terminate also skips the final wait and verification.
					OsmClient.ProcessResponses();
					if (OsmClient.IsTerminated())
						return;
					Thread.Sleep(20);
				}

				// Build and queue the command
				var serial = ("" + remote.Id + ":" + Functions.WirelessDeviceSerialNumberToString(remote.WirelessDevice.SerialNumber, false));
				serialNumbers.Add(serial);
				msg = OsmClient.CommandBuilder.CpAddKeyfob(serial);

				OsmClient.Log.Info("Adding remote: " + msg.ToXML());

				respActs = new OsmResponseActions()
				{
					Data = msg.msg,
					OnSuccess = (m, data) =>
					{
						// The sent message travels as data so the response can be checked against
						// it; a response failing this check is only logged and does not terminate.
						if (RemoteCommand_CpAddWireless.ResponseOk(data as OsmMessage, m))   // ignore version message
							OsmClient.Log.Info("Added remote: " + m.ToXML());
						else
							OsmClient.Log.Error("Error adding remote: " + m.ToXML());
						queued--;
					},
					OnError = (r, data) =>
					{
						OsmClient.Log.Error("Error adding remote: " + r.ErrorMessage);
						OsmClient.SetTerminate();
						queued--;
					}
				};
				OsmClient.SendCommandAsync(msg, respActs);
				queued++;
			}

			// Wait for replies before returning
			if (!OsmClient.IsTerminated())
			{
				OsmClient.WaitForAllProcessed();

				OsmClient.Log.Info("Verify remotes");

				var stepGetKeyfobs = new StepGetKeyfobs();
				var keyFobsOnDevice = stepGetKeyfobs.Run(OsmClient);

				// Mismatches are logged but not turned into a terminate.
				if (RemoteCommand_CpGetItems.ListsEqual(serialNumbers, keyFobsOnDevice))
					OsmClient.Log.Info("Detectors verified ok");
				else
				{
					OsmClient.Log.Error("Error verifying remotes - all added: " + string.Join(",", serialNumbers.ToArray()));
					OsmClient.Log.Error("Error verifying remotes - on device: " + keyFobsOnDevice);
				}
			}
		}
	}
}
