/*
 * Extends the connection input for a firmware update with the target device, the firmware bytes, a
 * firmware pack and a firmware code.
 */
namespace GaltaLio.Models
{
    using GaltaLio.Domain.Device.CpxDevice;

    public class FirmwareUpdateInputModel : ConnectionInputModel
    {
        public ICpxDevice Device { get; set; }

        public byte[] FirmwareData { get; set; }

        public FirmwarePack FirmwarePack { get; set; }

        public string FirmwareCode { get; set; }
    }
}
