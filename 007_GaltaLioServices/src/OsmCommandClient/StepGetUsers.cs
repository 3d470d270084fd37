using GaltaLio.Domain.Device;

namespace GaltaLio.Services.OsmCommandClient
{
    /// <summary>
    /// Opens the user table with the access code, then reads its raw bytes (the NV table, still
    /// encoded) between the users begin and end attributes. Null when the unit refuses.
    /// </summary>
    public class StepGetUsers : OsmCommandClientOperation
    {
        public byte[] Run(OsmCommandClientOperationInterface OsmClient, uint accessCode, uint recvBufferSize, int readMultiPackets)
        {
            // The answer names the command without the code ("CPGETUSERS:..."), so it is read as it comes.
            var answer = "";
            OsmClient.SendCommandBlocking(OsmClient.CommandBuilder.GetUsers(accessCode.ToString()), new OsmResponseActions
            {
                OnSuccess = (msg, data) => answer = RemoteCommand_CpGetItems.GetAnswer(msg.SendAnyCommandResult ?? ""),
                OnError = (msg, data) => OsmClient.Log.Error("Error getting users: " + msg.ErrorMessage)
            }, false);
            if (answer == "" || answer == "NOTALLOWED")
            {
                OsmClient.Log.Error("Users not read: " + answer);
                return null;
            }

            var reader = new StepGetConfiguration(OsmClient);
            var begin = (int)reader.GetAttribute(DeviceInfo.ScmdIdUsersBegin);
            var end = (int)reader.GetAttribute(DeviceInfo.ScmdIdUsersEnd);
            if (end <= begin)
            {
                return null;
            }

            var users = new byte[end - begin];
            reader.ReadRange(OsmClient.CommandBuilder.GetUsersData, users, begin, begin, end, (int)recvBufferSize, readMultiPackets);
            OsmClient.Log.Info("Got users");
            return users;
        }
    }
}
