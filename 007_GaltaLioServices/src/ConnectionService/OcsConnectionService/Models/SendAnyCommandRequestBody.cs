using GaltaLio.Domain.Device;

namespace GaltaLio.Services.ConnectionService.OcsConnectionService.Models
{
    /// <summary>
    /// Identifies the target panel by family and serial and holds the command text.
    /// </summary>
    public class SendAnyCommandRequestBody
    {
        public FamilyType DeviceType { get; set; }

        public string SerialNumber { get; set; }

        public string Command { get; set; }
    }
}
