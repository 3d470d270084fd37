namespace GaltaLio.Services.ConnectionService.OcsConnectionService.Models
{
    /// <summary>
    /// Response holds the device reply; Status and Error are read by the firmware upload to detect
    /// a locked device.
    /// </summary>
    public class SendAnyCommandResponse
    {
        public string Response { get; set; }

        public string Status { get; set; }

        public string Error { get; set; }
    }
}
