/*
 * Common base for the add-wireless commands, holding the check that a device reply echoes the sent
 * command and ends in EOK.
 */
using System;
using System.Xml.Serialization;
using GaltaLio.Utils;

namespace GaltaLio.Services.OsmCommandClient
{
    [XmlRoot("packet")]
    public abstract class RemoteCommand_CpAddWireless : OsmSendAnyCommand
    {
        public RemoteCommand_CpAddWireless() : base()
        {
        }

        public RemoteCommand_CpAddWireless(OsmCommandParams commandParams) : base(commandParams)
        {
        }

        public static bool ResponseOk(OsmMessage sentMsg, OsmMessage receivedMsg)
        {
            bool ok = false;
            string sent = sentMsg.DeviceCommand;
            string received = receivedMsg.SendAnyCommandResult;
            // A valid reply is the sent text plus a colon and a status, so it must be longer than
            // what was sent.
            if (sent.Length < received.Length)
            {
                int lastColon = received.LastIndexOf(':');
                int firstEqual = sent.IndexOf('=');
                // Example: sending "CPADDDETECTOR=3:AB" (length 18) and receiving
                // "CPADDDETECTOR=3:AB:EOK" puts the last colon at 18; both parts around '=' match,
                // and the status is EOK.
                if (lastColon > 0 && lastColon == sent.Length && firstEqual < lastColon
                    && sent.Substring(0, firstEqual) == received.Substring(0, firstEqual)
                    && sent.Substring(firstEqual + 1, lastColon - firstEqual - 1) == received.Substring(firstEqual + 1, lastColon - firstEqual - 1))
                {
                    string status = received.Substring(lastColon + 1);
                    ok = status == "EOK";
                }
            }
            return ok;
        }

    }
}
