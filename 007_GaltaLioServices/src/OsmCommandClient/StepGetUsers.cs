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
            var answer = RemoteCommand_CpGetItems.GetAnswer(RunSingleCommand(OsmClient, OsmClient.CommandBuilder.GetUsers(accessCode.ToString()), "Get users"));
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
