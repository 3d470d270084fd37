/*
 * Reads the firmware name and version from image bytes, converts version strings to and from uint,
 * checks a version against a minimum, and loads a FirmwarePack from a zip archive.
 */
using GaltaLio.Models;
using System.IO.Compression;

namespace GaltaLio.Services
{
    public interface IFirmwareService
    {
        string GetFirmwareName(byte[] firmwareData);
        string GetFirmwareVersion(byte[] firmwareData);
        string GetFirmware(uint iFirmware);
        string ParseVersionNumber(string firmwareVersion);
        bool IsProduction(uint firmwareNumber);
        uint ToUint(string firmwareVersion);
        bool IsValidNumber(string firmwareVersion);
        string ToString(uint firmwareUint);
        bool NotCompatible(string deviceFirmware, string minimumRequiredFirmwareStr);
        FirmwarePack LoadFirmwarePack(ZipArchive archive);
    }
}
