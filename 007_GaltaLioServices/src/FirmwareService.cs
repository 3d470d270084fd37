/*
 * Reads firmware name and version text from raw image bytes, converts versions between dotted text
 * and a packed 24-bit number, and loads firmware packs from zip archives. In the packed form the
 * top byte is the major part, the middle byte the minor part and the low byte the build. The
 * build's 0x80 bit marks a production release; without it the version is a release candidate,
 * written with RC. ToUint and ToString invert each other for well-formed input, and IsValidNumber
 * and NotCompatible rely on that.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Text;
using GaltaLio.Models;
using GaltaLio.Utils;
using GaltaLio.Utils.BinaryReadersWriters;

namespace GaltaLio.Services
{
    public class FirmwareService : IFirmwareService
    {
        /// <summary>
        /// Byte offsets in the image where the name string and the version text start; images no
        /// longer than these yield an empty string.
        /// </summary>
        private const int FirmwareNameIndex = 32;
        private const int FirmwareVersionIndex = 288;

        public string GetFirmwareName(byte[] firmwareData)
        {
            if (firmwareData.Length <= FirmwareNameIndex)
            {
                return string.Empty;
            }

            var firmwareName = string.Empty;

            using (var readStream = new MemoryStream(firmwareData.Skip(FirmwareNameIndex).ToArray()))
            {
                using (var reader = new BinaryReaderString(readStream))
                {
                    firmwareName = reader.ReadString();
                }
            }
            firmwareName = ConvertFirmwareName(firmwareName);
            return firmwareName;
        }

        /// <summary>
        /// Splits at the first underscore, so "ABC_1.2" becomes "ABC (1.2)"; a name with no
        /// underscore makes Substring throw.
        /// </summary>
        private string ConvertFirmwareName(string firmwareName)
        {
            var underscoreIndex = firmwareName.IndexOf("_");
            var mainPart = firmwareName.Substring(0, underscoreIndex);
            var secondIndex = underscoreIndex + 1;
            var versionPart = firmwareName.Substring(secondIndex, firmwareName.Length - secondIndex);
            return mainPart + " (" + versionPart + ")";
        }

        public string GetFirmwareVersion(byte[] firmwareData)
        {
            var firmwareVersion = string.Empty;
            var documentValue = "\"v\":\"";
            var documentValueEnd = "\"";
            var allowedChars = "0123456789.RC";

            if (firmwareData.Length <= FirmwareVersionIndex)
            {
                return firmwareVersion;
            }

            using (var readStream = new MemoryStream(firmwareData.Skip(FirmwareVersionIndex).ToArray()))
            {
                using (var reader = new BinaryReaderString(readStream))
                {
                    firmwareVersion = reader.ReadString();
                }
            }
            // Looks for a "v":"..." pair and keeps only digits, dots, R and C from its value, so
            // "v":"1.4 RC2" yields "1.4RC2". If the key or its closing quote is missing, the whole
            // read string is returned unfiltered.
            var versionIndex = firmwareVersion.IndexOf(documentValue);
            if (versionIndex >= 0)
            {
                versionIndex = versionIndex + documentValue.Length;
                var endIndex = firmwareVersion.IndexOf(documentValueEnd, versionIndex);
                if (endIndex > -1)
                {
                    firmwareVersion = firmwareVersion.Substring(versionIndex, endIndex - versionIndex);
                    var v = firmwareVersion;
                    firmwareVersion = "";
                    for (var i = 0; i < v.Length; i++)
                    {
                        if (allowedChars.IndexOf(v[i]) > -1)
                        {
                            firmwareVersion += v[i];
                        }
                    }
                }
            }
            return firmwareVersion;
        }

        public string GetFirmware(uint iFirmware)
        {
            // Prints the three bytes as they are, so 0x010283 gives "1.2.131" with the production
            // bit still in the last part; ParseVersionNumber turns that into display form.
            return ((iFirmware & 0xFF0000) >> 16).ToString() + "." + ((iFirmware & 0xFF00) >> 8).ToString() + "." + (iFirmware & 0xFF).ToString();
        }

        public string ParseVersionNumber(string firmwareVersion)
        {
            var splited = firmwareVersion.Split('.');

            if (splited.Length < 3)
            {
                throw new ArgumentException("Wrong firmware version");
            }

            // A last part of 128 or more is a production build, so "1.2.131" becomes "1.2.3" and
            // "1.2.5" becomes "1.2RC5"; a non-numeric part makes int.Parse throw.
            var v = int.Parse(splited[2]);

            return splited[0] + "." + splited[1]
                   + (v >= 128
                       ? "." + (v - 128).ToString()
                       : "RC" + v.ToString());
        }

        public bool IsProduction(uint firmwareNumber)
        {
            return ((firmwareNumber & 0x80) == 0x80);
        }

        /// <summary>
        /// Accepts "a.b.c" as production (128 is added to the build) or "a.bRCc" as a release
        /// candidate. For example, "1.2.3" gives 0x010283 and "1.2RC5" gives 0x010205. Parts that
        /// fail to parse count as 0, each part is cut to 8 bits, and any other shape returns 0.
        /// </summary>
        public uint ToUint(string firmwareVersion)
        {
            uint number = 0;
            var splited = firmwareVersion.Split('.');

            try
            {
                var rc = false;
                if (splited.Length == 2)
                {
                    var rcSplit = splited[1].Split('R');
                    if (rcSplit.Length == 2 && rcSplit[1].StartsWith("C"))
                    {
                        splited = new string[3] {splited[0], rcSplit[0], rcSplit[1].Substring(1)};
                        rc = true;
                    }
                }

                if (splited.Length == 3)
                {
                    ushort.TryParse(splited[0], out var part1);
                    ushort.TryParse(splited[1], out var part2);
                    ushort.TryParse(splited[2], out var part3);

                    if (!rc)
                    {
                        part3 = (ushort)(part3 + 128);
                    }
                    number = (((uint)(part1 & 0x000000FF)) << 16) + (((uint)(part2 & 0x000000FF) << 8)) + ((uint)(part3 & 0x000000FF));
                }
            }
            catch (Exception)
            {
            }

            return number;
        }

        public bool IsValidNumber(string firmwareVersion)
        {
            var fwNumber = ToUint(firmwareVersion);
            // Requires an exact round trip through the packed form and a nonzero major part. So
            // "01.2.3" fails because it comes back as "1.2.3", and "0.1.2" fails on the major
            // part.
            return firmwareVersion.Equals(ToString(fwNumber)) && (fwNumber & 0xFF0000) != 0;
        }

        public string ToString(uint firmwareUint)
        {
            var part1 = (firmwareUint >> 16) & 0xff;
            var part2 = (firmwareUint >> 8) & 0xff;
            var version = "RC";
            var mainPart = (firmwareUint & 0xff);

            if ((mainPart & 0x80) > 0)
            {
                version = ".";
                mainPart -= 0x80;
            }
            return part1 + "." + part2 + version + mainPart;
        }

        public bool NotCompatible(string deviceFirmware, string minimumRequiredFirmwareStr)
        {
            var result = true;
            uint firmwareUint = 0;

            // Dotted text is parsed as a version; anything else is read as hex holding the packed
            // number.
            if (deviceFirmware.IndexOf('.') > -1)
            {
                firmwareUint = ToUint(deviceFirmware);
            }
            else
            {
                firmwareUint = Converters.HexToUInt(deviceFirmware);
            }

            // Only nonzero production firmware is compared, so release candidates and 0 are never
            // reported as not compatible. Example: "1.2.3" (0x010283) against minimum "1.3.0"
            // (0x010380) returns true.
            if (IsProduction(firmwareUint) && firmwareUint > 0)
            {
                var minFirmwareUint = ToUint(minimumRequiredFirmwareStr);
                if (firmwareUint < minFirmwareUint)
                {
                    result = false;
                }
            }
            return !result;
        }

        public FirmwarePack LoadFirmwarePack(ZipArchive archive)
        {
            try
	        {
                // The manifest is matched case-insensitively by full path; if it is absent, the
                // null entry fails inside GetFirmwareManifest and surfaces as the FormatException
                // below.
                var manifestEntry = archive.Entries.FirstOrDefault(e => e.FullName.Equals("manifest.json", StringComparison.InvariantCultureIgnoreCase));
                var manifest = GetFirmwareManifest(manifestEntry);

                var files = new Dictionary<Models.FirmwarePackFile, byte[]>();
                // Every other entry must map to a file listed in the manifest; an unlisted path,
                // or two entries giving an equal key to Add, aborts the whole load.
                foreach (var e in archive.Entries.Except(new []{ manifestEntry}).ToArray())
                {
                    using var ms = new MemoryStream();
                    e.Open().CopyTo(ms);
                    var fileData = ms.ToArray();
                    var fileEntry = manifest.FirmwareFileEntryFromPath(e.FullName);
                    if (fileEntry == null)
                    {
                        throw new FormatException();
                    }
                    files.Add(fileEntry, fileData);
                }

                return new FirmwarePack(manifest, files);
	        }
	        catch
	        {
		        // Every failure, JSON errors included, becomes this same FormatException, and the
		        // underlying exception is not kept as its inner one.
		        throw new FormatException("Invalid efiz file", new FileLoadException());
	        }
        }

        /// <summary>
        /// Reads the entry as UTF-8 text and deserializes it as JSON into the manifest model.
        /// </summary>
        private FirmwarePackManifest GetFirmwareManifest(ZipArchiveEntry manifestEntry)
        {
            var jsonParser = new JsonSerializeService();
            var manifestJson = new StreamReader(manifestEntry.Open(), Encoding.UTF8).ReadToEnd();
            return jsonParser.Deserialize<FirmwarePackManifest>(manifestJson);
        }
    }
}
