/*
 * Input for uploading firmware: a device's basic info, firmware bytes and a code.
 */
namespace GaltaLio.Models
{
    using GaltaLio.Domain;

    public class OcsUploadFirmwareInputModel
    {
        public OsmDeviceBasicInfo Device { get; set; }
        public byte[] FirmwareData { get; set; }

        public string FirmwareCode { get; set; }
    }
}
