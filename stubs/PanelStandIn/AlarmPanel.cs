// Stands in for the alarm control panel that the program configures over a serial port (no panel is here).
// It sits behind the serial-port seam ISerialPortAdapter, takes SNAP frames as SnapPacketMediator writes them
// (SYNC 0x54, HDB2 0x50, HDB1 0x30 + length code, DAB, SAB, zero-padded payload, CRC8 over all but SYNC),
// drops frames whose header or CRC is wrong, and answers in the same framing from its own state: identification
// words, memory image, users, wireless device lists and database lines, time, codes and firmware.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using GaltaLio.Cryptography;
using GaltaLio.Interfaces;
using GaltaLio.Utils;

namespace PanelStandIn
{
    public partial class AlarmPanel : ISerialPortAdapter
    {
        private static readonly int[] SizeTable = { 0, 1, 2, 3, 4, 5, 6, 7, 8, 16, 32, 64, 128, 256, 256, 256 };
        private const byte Sync = 0x54, Hdb2 = 0x50, Hdb1 = 0x30, PanelAddress = 0x03, ProgrammerAddress = 0x01;
        private const byte ProgrammingCode = 12, DiagnosticCode = 3;
        private const int UserCapacity = 64, RadioCapacity = 64;
        /// <summary>Device info numbers the panel answers from its own state (SNAP "C" request).</summary>
        public const int FirmwareInfo = 0, FlashInfo = 2, SerialInfo = 3, ProdIdInfo = 6, ProdVerInfo = 7, MapSizeInfo = 23, SoftModulesInfo = 24, FifoVersionInfo = 39;
        public const uint PrimaryChoice = 0x0000, BackupChoice = 0x0100, FirstConfig = 0x0200;

        private readonly object _lock = new object();
        private readonly List<byte> _input = new List<byte>();
        private readonly Queue<byte> _output = new Queue<byte>();
        private readonly byte[] _buffer = new byte[256];
        private readonly List<byte> _pendingFirmware = new List<byte>();
        private readonly Queue<byte[]> _frames433 = new Queue<byte[]>(), _frames868 = new Queue<byte[]>();
        private TimeSpan _clockOffset;
        private char _authorization = '0';
        private bool _firmwareSwapped, _firmwareAccepted;

        /// <summary>Answers to the "C" device info request, by info number (hex, at most 8 characters).</summary>
        public Dictionary<int, string> Info { get; } = new Dictionary<int, string>();
        public byte[] Memory { get; }
        public uint SerialNumber { get; }
        public string ServiceCode { get; set; }
        public string InstallerCode { get; set; }
        public HashSet<byte> Modules { get; } = new HashSet<byte>();
        /// <summary>User records of the newer commands (js/jg/jd/jv) by user id.</summary>
        public SortedDictionary<byte, byte[]> Users { get; } = new SortedDictionary<byte, byte[]>();
        /// <summary>Size of one user record of the newer commands: 12 bytes, 44 with the name.</summary>
        public int UserRecordSize { get; set; } = 44;
        /// <summary>User table of the older commands (jw/jr), 16 bytes a user.</summary>
        public byte[] UserTable { get; private set; } = new byte[0];
        /// <summary>Wireless lists by kind: 'd' detectors, 'k' remote controllers, 's' sirens, 't' smart tags; 12-byte records by number.</summary>
        public Dictionary<char, SortedDictionary<uint, byte[]>> Radio { get; } = "dkst".ToDictionary(c => c, c => new SortedDictionary<uint, byte[]>());
        /// <summary>Smart-home sectors by index (1 to SectorCount), SectorSize bytes at most.</summary>
        public SortedDictionary<byte, Sector> Sectors { get; } = new SortedDictionary<byte, Sector>();
        public ushort SectorSize { get; set; } = 0x1000;
        public byte SectorCount { get; set; } = 31;
        /// <summary>SnapL device database lines (sections as text) by line id.</summary>
        public SortedDictionary<uint, string> Lines { get; } = new SortedDictionary<uint, string>();
        public char DatabaseMode { get; private set; } = 'n';
        public byte[] Firmware { get; private set; } = new byte[0];
        public string ReferenceKey { get; set; } = string.Empty;
        public bool ProgrammingMode { get; private set; }
        public bool Listening { get; private set; }
        public DateTime Time => DateTime.Now + _clockOffset;
        public InformationPortAdapter InformationPort { get; } = new InformationPortAdapter();

        /// <summary>
        /// A panel of the device type whose identification words are given (product id, product version, soft
        /// modules, flash word; DeviceService.GetDeviceUsingBasicInfo matches them), with an erased memory image
        /// (at least the config choices and two configuration slots of mapSize bytes) whose config choice points
        /// at those slots.
        /// </summary>
        public AlarmPanel(uint prodId, uint prodVer, uint softModules, uint flash, uint serialNumber, string serviceCode, string installerCode, uint mapSize = 0x8000, uint memorySize = 0)
        {
            SerialNumber = serialNumber;
            ServiceCode = serviceCode;
            InstallerCode = installerCode;
            Info[FirmwareInfo] = "00010080";
            Info[FlashInfo] = flash.ToString("X8");
            Info[SerialInfo] = serialNumber.ToString("X8");
            Info[ProdIdInfo] = prodId.ToString("X8");
            Info[ProdVerInfo] = prodVer.ToString("X8");
            Info[MapSizeInfo] = mapSize.ToString("X8");
            Info[SoftModulesInfo] = softModules.ToString("X8");
            Info[FifoVersionInfo] = "00000001";
            Memory = Enumerable.Repeat((byte)0xFF, (int)Math.Max(memorySize, FirstConfig + 2 * mapSize)).ToArray();
            WriteChoice(FirstConfig, FirstConfig + mapSize, 1);
        }

        /// <summary>A wireless device sends a radio frame; the panel reports it to Kg/KG while listening.</summary>
        public void Transmit(uint encrypted, uint decrypted, uint fixedPart, byte status = 0, bool band868 = false)
        {
            lock (_lock)
            {
                (band868 ? _frames868 : _frames433).Enqueue(new[] { U32Le(encrypted), U32Le(decrypted), U32Le(fixedPart), new[] { status } }.SelectMany(b => b).ToArray());
            }
        }

        /// <summary>Sends a monitor event frame (as the history stores it) on the information port, after the 0x5A 0xA5 mark.</summary>
        public void Report(byte eventClass, byte[] data, byte signal = 0, byte ber = 0)
            => InformationPort.Send(new byte[] { 0x5A, 0xA5 }.Concat(Frame(eventClass, data, signal, ber)).ToArray());

        #region ISerialPortAdapter

        public int WriteTimeout { get; set; }
        public int ReadTimeout { get; set; }
        public bool IsOpen { get; private set; }
        public bool IsOpening => false;

        public void OpenPort() => IsOpen = true;

        public void Close()
        {
            IsOpen = false;
            Clear();
        }

        public void Clear()
        {
            lock (_lock)
            {
                _input.Clear();
                _output.Clear();
            }
        }

        public byte[] Read() => Read(int.MaxValue);

        public byte[] Read(int bytesToRead)
        {
            lock (_lock)
            {
                var data = new List<byte>();
                while (data.Count < bytesToRead && _output.Count > 0)
                {
                    data.Add(_output.Dequeue());
                }
                return data.ToArray();
            }
        }

        public void Write(byte[] buffer)
        {
            if (!IsOpen)
            {
                return;
            }
            lock (_lock)
            {
                _input.AddRange(buffer);
                while (TakeFrame(out var frame))
                {
                    Answer(frame);
                }
            }
        }

        #endregion

        #region Framing

        private bool TakeFrame(out byte[] frame)
        {
            frame = null;
            while (_input.Count > 0 && _input[0] != Sync)
            {
                _input.RemoveAt(0);
            }
            if (_input.Count < 3 || _input.Count < SizeTable[_input[2] & 0x0F] + 6)
            {
                return false;
            }
            frame = _input.Take(SizeTable[_input[2] & 0x0F] + 6).ToArray();
            var valid = (frame[1] & 0xFC) == Hdb2 && (frame[2] & 0xF0) == Hdb1 && (frame[3] == PanelAddress || frame[3] == 0x04)
                && frame[4] == ProgrammerAddress && Crc8(frame.Skip(1).Take(frame.Length - 2)) == frame[frame.Length - 1];
            // A frame with a wrong header or CRC is dropped from the first byte, so a real SYNC inside it is found.
            _input.RemoveRange(0, valid ? frame.Length : 1);
            return valid || TakeFrame(out frame);
        }

        private void Send(string name, params byte[][] parts)
        {
            var payload = Encoding.ASCII.GetBytes(name).Concat(parts.SelectMany(p => p)).ToList();
            var index = Array.FindIndex(SizeTable, s => s >= payload.Count);
            payload.AddRange(new byte[SizeTable[index] - payload.Count]);
            var frame = new List<byte> { Sync, Hdb2 | 0x02, (byte)(Hdb1 | index), ProgrammerAddress, PanelAddress };
            frame.AddRange(payload);
            frame.Add(Crc8(frame.Skip(1)));
            frame.ForEach(_output.Enqueue);
        }

        /// <summary>CRC-8 of the SNAP header's error detection method 3: x^8+x^5+x^4+1, bit-reversed, from 0.</summary>
        public static byte Crc8(IEnumerable<byte> data)
        {
            byte crc = 0;
            foreach (var b in data)
            {
                crc ^= b;
                for (var i = 0; i < 8; i++)
                {
                    crc = (byte)((crc & 1) != 0 ? (crc >> 1) ^ 0x8C : crc >> 1);
                }
            }
            return crc;
        }

        private static uint Crc32(IEnumerable<byte> data)
        {
            var crc = 0xFFFFFFFF;
            foreach (var b in data)
            {
                crc ^= b;
                for (var i = 0; i < 8; i++)
                {
                    crc = (crc & 1) != 0 ? (crc >> 1) ^ 0xEDB88320 : crc >> 1;
                }
            }
            return ~crc;
        }

        #endregion

        #region Requests

        private void Answer(byte[] frame)
        {
            var p = frame.Skip(5).Take(frame.Length - 6).ToArray();
            if (p.Length == 0)
            {
                return;
            }
            if ((frame[1] & 0x03) != 0x01)
            {
                // Raw mode requests without a name: 12 enters programming mode, 3 returns to diagnostic mode.
                ProgrammingMode = p[0] == ProgrammingCode || (ProgrammingMode && p[0] != DiagnosticCode);
                return;
            }
            var name = Name(p);
            var code = Text(p, name.Length);
            switch (name)
            {
                case "C":
                    RefreshInfo();
                    var info = int.Parse(Encoding.ASCII.GetString(p, 1, 2), NumberStyles.HexNumber);
                    Info.TryGetValue(info, out var value);
                    Send("C", Ascii(info.ToString("X2") + ":" + (value ?? "").PadLeft(8, '0').Substring(0, 8)));
                    break;
                case "P":
                    _authorization = code == ServiceCode ? '1' : code == InstallerCode ? '2' : '0';
                    Send("P", Ascii(_authorization.ToString()));
                    break;
                case "G":
                    var address = U32Be(p, 1);
                    var length = address + p[5] <= Memory.Length && CodeValid(Text(p, 6)) ? p[5] : 0;
                    Send("G", p.Skip(1).Take(4).ToArray(), new[] { (byte)length }, Memory.Skip((int)address).Take(length).ToArray());
                    break;
                case "B":
                    Array.Copy(p, 3, _buffer, p[1], Math.Min(p[2], _buffer.Length - p[1]));
                    Send("B", new[] { p[1], p[2] });
                    break;
                case "c":
                case "W":
                    Send(name, Ascii(WriteMemory(name == "c", U32Be(p, 1), p[5], p[6] << 8 | p[7]).ToString()));
                    break;
                case "s":
                    var choice = ReadChoice();
                    var swapped = choice != null && _authorization != '0';
                    if (swapped)
                    {
                        WriteChoice(choice[1], choice[0], choice[2]);
                    }
                    Send("s", new[] { (byte)(swapped ? 1 : 0) });
                    break;
                case "d":
                    if (DateTime.TryParseExact(code, "yy-MM-dd,HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, out var time))
                    {
                        _clockOffset = time - DateTime.Now;
                    }
                    Send("d", Ascii(Time.ToString("yy-MM-dd,HH:mm:ss", CultureInfo.InvariantCulture)));
                    break;
                case "N":
                    // One pair (module type, active) for each module type asked about.
                    Send("N", Ascii("1"), p.Skip(1).Reverse().SkipWhile(b => b == 0).Reverse().SelectMany(m => new[] { m, (byte)(Modules.Contains(m) ? 1 : 0) }).ToArray());
                    break;
                case "E":
                    Send("E", new[] { p[1], p[2] }, Ascii(new string(ReferenceKey.Skip(p[1]).Take(p[2]).ToArray()).PadRight(p[2], '\0')));
                    break;
                case "b":
                    var ok = _authorization == '1' && U32Be(p, 1) <= 0x1000000;
                    if (ok)
                    {
                        var at = (int)U32Be(p, 1);
                        var data = p.Skip(7).Take(p[5] << 8 | p[6]).ToArray();
                        _pendingFirmware.AddRange(new byte[Math.Max(0, at + data.Length - _pendingFirmware.Count)]);
                        _pendingFirmware.RemoveRange(at, data.Length);
                        _pendingFirmware.InsertRange(at, data);
                    }
                    Send("b", Ascii(ok ? "1" : "0"));
                    break;
                case "u":
                    // Without the service code the update is refused ('a'); with it a received image is swapped in.
                    if (_authorization == '1' && _pendingFirmware.Count > 0)
                    {
                        Firmware = _pendingFirmware.ToArray();
                        _pendingFirmware.Clear();
                        _firmwareSwapped = true;
                    }
                    Send("u", Ascii(_authorization == '1' ? "1" : "a"));
                    break;
                case "y":
                    Send("y", Ascii(_firmwareAccepted ? "1" : "0"));
                    break;
                case "Z":
                    // Reset: no reply; the panel starts again outside programming mode, without authorization,
                    // running the image swapped in before.
                    ProgrammingMode = Listening = false;
                    _authorization = '0';
                    _firmwareAccepted = _firmwareSwapped;
                    _firmwareSwapped = false;
                    // The image names its version as "v":"1.2.3" (or "1.2RC3") in the text at offset 288; the panel
                    // reports it packed: major, minor, build (+128 for a release).
                    var version = Regex.Match(Text(Firmware, 288), "\"v\":\"(\\d+)\\.(\\d+)(\\.|RC)(\\d+)\"");
                    if (_firmwareAccepted && version.Success)
                    {
                        var part = version.Groups.Cast<Group>().Select(g => int.TryParse(g.Value, out var n) ? n & 0xFF : 0).ToArray();
                        Info[FirmwareInfo] = (part[1] << 16 | part[2] << 8 | (part[4] + (version.Groups[3].Value == "." ? 128 : 0)) & 0xFF).ToString("X8");
                    }
                    break;
                default:
                    if (name[0] == 'j')
                    {
                        AnswerUsers(name, p);
                    }
                    else if (name[0] == 'K')
                    {
                        AnswerRadio(name, p);
                    }
                    else if (name == "w")
                    {
                        AnswerSectors(p);
                    }
                    else if (name[0] == 'L')
                    {
                        AnswerDatabase(name, Text(p, 2));
                    }
                    else
                    {
                        // Unknown or malformed request.
                        Send("Z");
                    }
                    break;
            }
        }

        private void AnswerUsers(string name, byte[] p)
        {
            var id = name == "jr" || name == "jv" || name == "jw" ? (byte)0 : byte.Parse(Encoding.ASCII.GetString(p, 2, 2), NumberStyles.HexNumber);
            var hexId = Ascii(id.ToString("X2"));
            switch (name)
            {
                case "jv":
                    Send(name, new[] { (byte)(UserCapacity / 8) }, Bitmask(Users.Keys.Select(k => (uint)k), UserCapacity));
                    break;
                case "jg":
                    var found = Users.TryGetValue(id, out var record);
                    var result = !CodeValid(Text(p, 4)) ? "a" : found ? "1" : "0";
                    Send(name, hexId, Ascii(result), result == "1" ? record : new byte[0]);
                    break;
                case "js":
                case "jd":
                    var codeAt = name == "js" ? 4 + UserRecordSize : 4;
                    var valid = CodeValid(Text(p, codeAt));
                    if (valid && name == "js")
                    {
                        Users[id] = p.Skip(4).Take(UserRecordSize).ToArray();
                    }
                    else if (valid && id == 0)
                    {
                        Users.Clear();
                    }
                    else if (valid)
                    {
                        Users.Remove(id);
                    }
                    Send(name, hexId, Ascii(valid ? "1" : "a"));
                    break;
                case "jw":
                    // The table is kept up to its last written 16-byte record; padding zeros after it are not users.
                    var table = p.Skip(2).Take((p.Length - 2) / 16 * 16).ToList();
                    while (table.Count >= 16 && table.Skip(table.Count - 16).All(b => b == 0))
                    {
                        table.RemoveRange(table.Count - 16, 16);
                    }
                    UserTable = table.ToArray();
                    Send(name, Ascii("1"));
                    break;
                case "jr":
                    Send(name, new[] { (byte)Math.Min(UserTable.Length, 250) }, UserTable.Take(250).ToArray());
                    break;
                default:
                    Send("Z");
                    break;
            }
        }

        private void AnswerRadio(string name, byte[] p)
        {
            switch (name)
            {
                case "Ks":
                case "Kp":
                    Listening = name == "Ks";
                    Send(name, Ascii("1"));
                    return;
                case "Kg":
                case "KG":
                    var frames = name == "Kg" ? _frames433 : _frames868;
                    var heard = Listening && frames.Count > 0;
                    Send(name, Ascii(heard ? "1" : "0"), heard ? frames.Dequeue() : new byte[0]);
                    return;
            }
            if (name.Length != 3 || !Radio.TryGetValue(name[2], out var list))
            {
                Send("Z");
                return;
            }
            switch (name[1])
            {
                case 'a':
                    var record = p.Skip(3).Take(12).ToArray();
                    var number = BitConverter.ToUInt32(record, 0);
                    var serial = BitConverter.ToUInt32(record, 4);
                    var error = list.Count >= RadioCapacity ? "F" : list.ContainsKey(number) ? "I" : list.Values.Any(r => BitConverter.ToUInt32(r, 4) == serial) ? "S" : null;
                    if (error == null)
                    {
                        list[number] = record;
                    }
                    Send(name, Ascii(error == null ? "1" : "0" + error));
                    break;
                case 'i':
                    var id = uint.Parse(Text(p, 3), NumberStyles.HexNumber);
                    var found = list.TryGetValue(id, out var device);
                    Send(name, Ascii(id.ToString("X2").Substring(0, 2) + (found ? "1" : "u")), found ? device : new byte[0]);
                    break;
                case 'd':
                    var removed = list.Remove(p[3]);
                    Send(name, Ascii(removed ? "1" : "0u"));
                    break;
                case 'e':
                    list.Clear();
                    Send(name, Ascii("1"));
                    break;
                case 'v':
                    Send(name, new[] { (byte)(RadioCapacity / 8) }, Bitmask(list.Keys, RadioCapacity));
                    break;
                case 'l':
                    Send(name, new[] { (byte)list.Count }, list.Values.SelectMany(r => r).ToArray());
                    break;
                default:
                    Send("Z");
                    break;
            }
        }

        /// <summary>
        /// Smart-home sectors ("w" and a sub-command): i info, r read, w write, s save (marks the sector valid),
        /// f clear one sector or all (0xFF), x run a scene (known when a valid sector names it). A reply repeats the
        /// sub-command, as the request layouts describe; a refusal has '0' in its place, where the reader looks.
        /// </summary>
        private void AnswerSectors(byte[] p)
        {
            var index = p.Length > 2 ? p[2] : (byte)0;
            Sectors.TryGetValue(index, out var sector);
            var result = "1";
            var data = new byte[0];
            switch ((char)p[1])
            {
                case 'i':
                    var valid = Sectors.Where(x => x.Value.Valid).Aggregate(0u, (bits, x) => bits | 1u << x.Key);
                    result = SectorSize.ToString("X4") + SectorSize.ToString("X4") + SectorCount.ToString("X2") + valid.ToString("X8");
                    break;
                case 'r':
                    var offset = p[3] | p[4] << 8;
                    var part = sector?.Data.Skip(offset).Take(p[5]).ToArray();
                    result = part != null && part.Length == p[5] ? "" : "0";
                    data = result == "" ? new[] { index, p[3], p[4], p[5] }.Concat(part).ToArray() : data;
                    break;
                case 'w':
                    sector = sector ?? (Sectors[index] = new Sector());
                    sector.Valid = false;
                    var at = p[3] | p[4] << 8;
                    sector.Data.AddRange(new byte[Math.Max(0, at + p[5] - sector.Data.Count)]);
                    sector.Data.RemoveRange(at, p[5]);
                    sector.Data.InsertRange(at, p.Skip(6).Take(p[5]));
                    break;
                case 's':
                    result = sector != null ? "1" : "0";
                    if (sector != null)
                    {
                        sector.Valid = true;
                    }
                    break;
                case 'f':
                    if (index == 0xFF)
                    {
                        Sectors.Clear();
                    }
                    Sectors.Remove(index);
                    break;
                case 'x':
                    var scene = Text(p, 2);
                    result = Sectors.Values.Any(x => x.Valid && Encoding.UTF8.GetString(x.Data.ToArray()).Contains(scene)) ? "1" : "0";
                    if (result == "1")
                    {
                        ScenesRun.Add(scene);
                    }
                    break;
                default:
                    Send("Z");
                    return;
            }
            Send("w", result == "0" ? new byte[0] : new[] { p[1] }, Ascii(result), data);
        }

        /// <summary>
        /// SnapL device database: LW writes a line ("id:sections"), LL lists line ids of a group after a given id
        /// (ending with 0), LR reads a line back with its serial section first ("id:N<serial>"), LG erases a
        /// group, LD erases the listed lines, La/Lp/Lu/Ld/Ln/LF switch the mode, Lr reports a Z-Wave device (AlarmPanel.Smart.cs). Groups: 'A' and 'o' all lines, 'R' lines with a line in or out
        /// section (wireless inputs and outputs), 'Z' and 'h' lines with a Z-Wave section, 'U' the others.
        /// </summary>
        private void AnswerDatabase(string name, string text)
        {
            var type = text.Length > 0 ? text[0] : 'A';
            switch (name)
            {
                case "LW":
                    var colon = text.IndexOf(':');
                    var written = colon > 0 && uint.TryParse(text.Substring(0, colon), out var line) && line > 0;
                    if (written)
                    {
                        Lines[uint.Parse(text.Substring(0, colon))] = text.Substring(colon + 1).TrimEnd(';');
                    }
                    Send(name, Ascii(written ? ":1" : ":0C"));
                    break;
                case "LL":
                    uint.TryParse(text.Substring(1), out var after);
                    var ids = Lines.Keys.Where(i => i > after && InGroup(Lines[i], type)).Take(30).Select(i => i.ToString()).Concat(new[] { "0" });
                    Send(name, Ascii(type + "1:" + string.Join(",", ids)));
                    break;
                case "LR":
                    uint.TryParse(text.Split(',', ':')[0], out var id);
                    if (!Lines.TryGetValue(id, out var data))
                    {
                        Send(name, Ascii(":0N"));
                        break;
                    }
                    var sections = Sections(data);
                    var serial = sections.FirstOrDefault(x => x.StartsWith("N"));
                    var rest = sections.Where(x => x != serial);
                    Send(name, Ascii(":1:" + string.Join(",", new[] { id + ":" + (serial ?? "N0") }.Concat(rest)) + ";"));
                    break;
                case "LG":
                    foreach (var key in Lines.Keys.Where(k => InGroup(Lines[k], type)).ToList())
                    {
                        Lines.Remove(key);
                    }
                    Send(name, Ascii(type + "1"));
                    break;
                case "LD":
                    foreach (var item in text.Split(','))
                    {
                        Lines.Remove(uint.TryParse(item, out var number) ? number : 0);
                    }
                    Send(name, Ascii(":1"));
                    break;
                case "Lr":
                    AnswerDetect(type);
                    break;
                case "La":
                case "Lp":
                case "Lu":
                case "Ld":
                case "Ln":
                case "LF":
                    // Mode switches: a (keeloq master), p (programming), u (detection), d (output test), n and F (main).
                    DatabaseMode = name == "LF" ? 'n' : name[1];
                    Send(name, Ascii(type + "1"));
                    break;
                default:
                    Send("Z");
                    break;
            }
        }

        private static bool InGroup(string line, char type)
        {
            var kinds = Sections(line).Select(x => x.TrimStart('0', '1', '2', '3', '4', '5', '6', '7', '8', '9', ':')).Where(x => x.Length > 0).Select(x => x[0]).ToList();
            var smart = kinds.Contains('h');
            var radio = !smart && (kinds.Contains('i') || kinds.Contains('o'));
            return type == 'A' || type == 'o' || ((type == 'Z' || type == 'h') && smart) || (type == 'R' && radio) || (type == 'U' && !smart && !radio);
        }

        /// <summary>Splits a line at the commas outside quoted names.</summary>
        private static string[] Sections(string line) => Regex.Split(line, ",(?=(?:[^\"]*\"[^\"]*\")*[^\"]*$)");

        #endregion

        #region Memory

        /// <summary>
        /// Copies the write buffer to memory: "W" at an absolute address, "c" relative to the configuration slot
        /// not in use (the swap "s" then selects it). Replies '1', 'a' without a correct code, 'b' past the buffer,
        /// 'm' past the memory.
        /// </summary>
        private char WriteMemory(bool relative, uint address, int offset, int length)
        {
            if (_authorization == '0')
            {
                return 'a';
            }
            if (offset + length > _buffer.Length)
            {
                return 'b';
            }
            var target = relative ? (ReadChoice()?[1] ?? uint.MaxValue) + (long)address : address;
            if (target + length > Memory.Length)
            {
                return 'm';
            }
            Array.Copy(_buffer, offset, Memory, target, length);
            return '1';
        }

        /// <summary>The primary config choice (primary address, secondary address, flags), null when its CRC is wrong.</summary>
        private uint[] ReadChoice()
        {
            var words = Enumerable.Range(0, 4).Select(i => U32Be(Memory, (int)PrimaryChoice + 4 * i)).ToArray();
            return Crc32(Memory.Skip((int)PrimaryChoice).Take(12)) == words[3] ? words.Take(3).ToArray() : null;
        }

        private void WriteChoice(uint primary, uint secondary, uint flags)
        {
            var bytes = new[] { primary, secondary, flags }.SelectMany(U32BeBytes).ToList();
            bytes.AddRange(U32BeBytes(Crc32(bytes)));
            bytes.CopyTo(Memory, (int)PrimaryChoice);
            bytes.CopyTo(Memory, (int)BackupChoice);
        }

        #endregion

        #region Helpers

        private bool CodeValid(string code) => code == ServiceCode || code == InstallerCode;

        private static string Name(byte[] p)
        {
            var first = (char)p[0];
            var length = first == 'j' || first == 'L' ? 2 : first == 'K' ? ("sSpgG".IndexOf((char)p[1]) >= 0 ? 2 : 3) : 1;
            return Encoding.ASCII.GetString(p, 0, length);
        }

        /// <summary>The text from index up to the first zero byte (the payload padding ends it otherwise).</summary>
        private static string Text(byte[] p, int index)
        {
            var end = Array.IndexOf(p, (byte)0, Math.Min(index, p.Length));
            return index >= p.Length ? string.Empty : Encoding.ASCII.GetString(p, index, (end < 0 ? p.Length : end) - index);
        }

        private static byte[] Ascii(string s) => Encoding.ASCII.GetBytes(s);

        private static uint U32Be(byte[] p, int i) => (uint)(p[i] << 24 | p[i + 1] << 16 | p[i + 2] << 8 | p[i + 3]);

        private static byte[] U32BeBytes(uint v) => new[] { (byte)(v >> 24), (byte)(v >> 16), (byte)(v >> 8), (byte)v };

        private static byte[] U32Le(uint v) => BitConverter.GetBytes(v);

        private static byte[] Bitmask(IEnumerable<uint> ids, int capacity)
        {
            var bits = new byte[capacity / 8];
            foreach (var id in ids.Where(i => i < capacity))
            {
                bits[id / 8] |= (byte)(1 << (int)(id % 8));
            }
            return bits;
        }

        #endregion
    }

    public class Sector
    {
        public List<byte> Data { get; } = new List<byte>();
        public bool Valid { get; set; }
    }

    /// <summary>
    /// The panel's information port (monitoring), a second serial port. While it is open, what the panel sends
    /// there goes out as one stream TEA-encrypted (CFB, from the port's opening) with the monitor code, each
    /// byte's bits mirrored; bytes sent while it is closed are lost.
    /// </summary>
    public class InformationPortAdapter : IInformationSerialPortAdapter
    {
        private readonly Queue<byte> _output = new Queue<byte>();
        private TEA _cipher = new TEA();

        /// <summary>The user's code the monitor stream is encrypted with; none leaves it plain.</summary>
        public string MonitorCode { get; set; }

        public int WriteTimeout { get; set; }
        public int ReadTimeout { get; set; }
        public bool IsOpen { get; private set; }
        public bool IsOpening => false;

        public void OpenPort()
        {
            _cipher = new TEA { Key = MonitorCode };
            IsOpen = true;
        }

        public void Close() => IsOpen = false;

        public void Clear()
        {
            lock (_output)
            {
                _output.Clear();
            }
        }

        /// <summary>The panel sends bytes on the information port.</summary>
        public void Send(byte[] data)
        {
            lock (_output)
            {
                if (IsOpen)
                {
                    Array.ForEach(_cipher.Encrypt(data), b => _output.Enqueue(b.Reverse()));
                }
            }
        }

        public byte[] Read() => Read(int.MaxValue);

        public byte[] Read(int bytesToRead)
        {
            lock (_output)
            {
                var data = new List<byte>();
                while (data.Count < bytesToRead && _output.Count > 0)
                {
                    data.Add(_output.Dequeue());
                }
                return data.ToArray();
            }
        }

        public void Write(byte[] buffer)
        {
        }
    }
}
