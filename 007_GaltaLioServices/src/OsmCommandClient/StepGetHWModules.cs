using GaltaLio.Domain.Device;

namespace GaltaLio.Services.OsmCommandClient
{
    /// <summary>
    /// Asks which extension modules are fitted; null when the unit does not answer EOK.
    /// </summary>
    public class StepGetHWModules : OsmCommandClientOperation
    {
        public DeviceModules Run(OsmCommandClientOperationInterface OsmClient)
        {
            DeviceModules modules = null;
            var command = OsmClient.CommandBuilder.GetHWModules();
            OsmClient.Log.Info("Query for HW modules: " + command.ToXML());

            OsmClient.SendCommandBlocking(command, new OsmResponseActions
            {
                OnSuccess = (msg, data) =>
                {
                    OsmClient.Log.Info("Got HW modules: " + msg.ToXML());
                    modules = RemoteCommand_GetHWModules.GetResponse(msg);
                },
                OnError = (msg, data) =>
                {
                    OsmClient.Log.Error("Error getting HW modules: " + msg.ErrorMessage);
                    OsmClient.SetTerminate();
                }
            }, false);

            return modules;
        }
    }
}
