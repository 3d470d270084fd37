namespace GaltaLio.Services.OsmCommandClient
{
    /// <summary>
    /// Reads the wireless detector list of a classic unit. The answer ends with ';' when the list
    /// goes on in a second part, which IsSecondPart then asks for.
    /// </summary>
    public class StepGetDevicesClassic : OsmCommandClientOperation
    {
        public bool IsSecondPart { get; set; }

        public string Run(OsmCommandClientOperationInterface OsmClient)
        {
            return RunSingleCommand(OsmClient, OsmClient.CommandBuilder.CpGetDetectors(IsSecondPart), "Get detectors");
        }
    }
}
