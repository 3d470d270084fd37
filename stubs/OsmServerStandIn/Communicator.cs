// Stands in for the panel's remote communicator (the module the remote server and the command service
// relay device commands to). It answers the text commands the program sends: "SNAP=<payload>" is framed
// as a SNAP request and written into the panel stand-in, whose answer comes back as text;
// "GETATTRIBUTE=n" asks the panel's device info n (below 100) or reads the communicator's own attributes;
// raw hex frames ("0x00" type, 8-digit begin and end, data) write and read the configuration and
// firmware images the communicator keeps in its flash (state built from the frames it was sent; configuration
// frames come XOR-coded with the serial number's byte, as the program codes memory maps, and are kept plain,
// so a read gives the plain map). "TMPUNLOCKCFG=code" and "CPGETUSERS=code" are checked by the panel ("P"),
// "GETHWMODULES" asks the panel which module types it has ("N"), CPGETDETECTORS/KEYFOBS/TAG list its
// wireless devices ("Kl", as "number:serial" entries, EEMPTY when none). Raw external-flash reads (event
// history) read the panel's memory image, the flash the communicator sits on.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using PanelStandIn;

namespace OsmServerStandIn
{
    public class Communicator
    {
        private const byte ConfigFrame = 0x01, FirmwareFrame = 0x02, EndFrame = 0x04, GetConfig = 0x08, ReadEflash = 0x10;
        private static readonly int[] SizeTable = { 0, 1, 2, 3, 4, 5, 6, 7, 8, 16, 32, 64, 128, 256, 256, 256 };

        public AlarmPanel Panel { get; }
        public List<byte> Configuration { get; } = new List<byte>();
        public List<byte> Firmware { get; } = new List<byte>();
        /// <summary>Frames of each kind whose end flag has been received.</summary>
        public int ConfigurationsCompleted { get; private set; }
        public int FirmwaresCompleted { get; private set; }
        /// <summary>The communicator's own attributes (numbers from 100), hex text; missing ones read 0.</summary>
        public Dictionary<int, string> Attributes { get; } = new Dictionary<int, string>();
        public string FirmwareUnlockCode { get; set; }
        public bool FirmwareUnlocked { get; private set; }

        public Communicator(AlarmPanel panel)
        {
            Panel = panel;
            Panel.OpenPort();
        }

        /// <summary>Answers one device command; null when the command is not known.</summary>
        public string Execute(string command)
        {
            lock (this)
            {
                if (command.StartsWith("SNAP="))
                    return Snap(command.Substring(5));
                if (command.StartsWith("GETATTRIBUTE="))
                {
                    var n = int.Parse(command.Substring(13), CultureInfo.InvariantCulture);
                    string value;
                    if (n < 100)
                        value = Snap("C" + n.ToString("X2")).Substring(4);
                    else
                        value = Attributes.TryGetValue(n, out var v) ? v : "0";
                    return $"ATTRIBUTE({n}):0x{value}";
                }
                if (command.StartsWith("TMPUNLOCKCFG="))
                    return "TMPUNLOCKCFG:" + (Snap("P" + command.Substring(13)) == "P1" ? "OK" : "EPERMISIONS");
                if (command.StartsWith("CPGETUSERS="))
                    return "CPGETUSERS:" + (Snap("P" + command.Substring(11)) == "P1" ? "OK" : "NOTALLOWED");
                if (command == "GETHWMODULES")
                {
                    var answer = SnapBytes(new byte[] { (byte)'N', 0, 1, 2, 3, 4, 5, 6, 7, 8 });
                    var fitted = Enumerable.Range(0, (answer.Length - 2) / 2).Where(i => answer[3 + 2 * i] == 1).Select(i => answer[2 + 2 * i]);
                    return "GETHWMODULES:EOK=" + string.Join(",", fitted);
                }
                var kind = command == "CPGETDETECTORS" ? 'd' : command == "CPGETKEYFOBS" ? 'k' : command == "CPGETTAG" ? 't' : '\0';
                if (kind != '\0')
                {
                    var list = SnapBytes(new[] { (byte)'K', (byte)'l', (byte)kind });
                    var entries = Enumerable.Range(0, list[3]).Select(i => BitConverter.ToUInt32(list, 4 + 12 * i) + ":" + BitConverter.ToUInt32(list, 8 + 12 * i).ToString("X7"));
                    return command + ":" + (list[3] == 0 ? "EEMPTY" : string.Join(",", entries));
                }
                if (command.StartsWith("TMPUNLOCKFRMW="))
                {
                    FirmwareUnlocked = command.Substring(14) == FirmwareUnlockCode;
                    return FirmwareUnlocked ? "TMPUNLOCKFRMW:OK" : "TMPUNLOCKFRMW:EPERMISIONS";
                }
                if (command == "RESET")
                    return "RESET:OK";
                if (command.StartsWith("0x00") && command.Length >= 22)
                    return Raw(command);
                return null;
            }
        }

        private string Raw(string command)
        {
            var type = byte.Parse(command.Substring(4, 2), NumberStyles.HexNumber);
            var begin = int.Parse(command.Substring(6, 8), NumberStyles.HexNumber);
            var end = int.Parse(command.Substring(14, 8), NumberStyles.HexNumber);
            var data = Enumerable.Range(0, (command.Length - 22) / 2).Select(i => byte.Parse(command.Substring(22 + 2 * i, 2), NumberStyles.HexNumber)).ToArray();
            var answer = new byte[0];
            if ((type & GetConfig) != 0)
            {
                // Flash past the image is erased and reads 0xFF.
                answer = Configuration.Concat(Enumerable.Repeat((byte)0xFF, Math.Max(0, end - Configuration.Count))).Skip(begin).Take(Math.Max(0, end - begin)).ToArray();
            }
            else if ((type & ReadEflash) != 0)
            {
                answer = Panel.Memory.Skip(begin).Take(Math.Max(0, end - begin)).ToArray();
                end = begin + answer.Length;
            }
            else if ((type & (ConfigFrame | FirmwareFrame)) != 0)
            {
                var image = (type & ConfigFrame) != 0 ? Configuration : Firmware;
                if (image == Firmware && !FirmwareUnlocked && FirmwareUnlockCode != null)
                    return null;
                if (begin == 0)
                    image.Clear();
                image.AddRange(new byte[Math.Max(0, begin + data.Length - image.Count)]);
                var serial = Panel.SerialNumber;
                var code = image == Configuration ? (byte)(serial >> 24 ^ serial >> 16 ^ serial >> 8 ^ serial) : (byte)0;
                for (var i = 0; i < data.Length; i++)
                    image[begin + i] = (byte)(begin + i < 4 ? data[i] : data[i] ^ code);
                if ((type & EndFrame) != 0)
                {
                    if (image == Configuration) ConfigurationsCompleted++; else FirmwaresCompleted++;
                }
            }
            else
            {
                return null;
            }
            return "0x00" + type.ToString("X2") + begin.ToString("X8") + end.ToString("X8") + string.Concat(answer.Select(b => b.ToString("X2")));
        }

        /// <summary>Frames the payload as a named SNAP request to the panel and returns the panel's answer payload.</summary>
        public string Snap(string payload)
        {
            var data = SnapBytes(Encoding.UTF8.GetBytes(payload));
            return Encoding.UTF8.GetString(data, 0, Array.FindLastIndex(data, b => b != 0) + 1);
        }

        /// <summary>The panel's answer payload, with the frame's zero padding.</summary>
        public byte[] SnapBytes(byte[] payload)
        {
            var bytes = payload.ToList();
            var index = Array.FindIndex(SizeTable, s => s >= bytes.Count);
            bytes.AddRange(new byte[SizeTable[index] - bytes.Count]);
            var frame = new List<byte> { 0x54, 0x51, (byte)(0x30 | index), 0x03, 0x01 };
            frame.AddRange(bytes);
            frame.Add(AlarmPanel.Crc8(frame.Skip(1)));
            Panel.Write(frame.ToArray());
            var answer = Panel.Read();
            return answer.Length < 6 ? new byte[0] : answer.Skip(5).Take(SizeTable[answer[2] & 0x0F]).ToArray();
        }
    }
}
