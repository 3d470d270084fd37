namespace GaltaLio.Services.OsmCommandClient
{
    /// <summary>
    /// Reads the keyfob list, "CPGETKEYFOBS:id:serial,..." or "CPGETKEYFOBS:EEMPTY".
    /// </summary>
    public class StepGetKeyfobs : OsmCommandClientOperation
    {
        public string Run(OsmCommandClientOperationInterface OsmClient)
        {
            return RunSingleCommand(OsmClient, OsmClient.CommandBuilder.CpGetKeyfobs(), "Get keyfobs");
        }
    }
}
