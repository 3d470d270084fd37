/*
 * Answers zone-allocation questions for the device in the data context: which wired and wireless
 * line numbers are free, how many more of each device kind fit, and how many are configured now.
 * Wired inputs, wireless inputs and, on some devices, wireless sirens share one pool of zone
 * numbers. For that reason most limits subtract the other kinds from the zone count. Each answer
 * is computed from the context on every call.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.DataContext;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Resources;

namespace GaltaLio.Services
{
    public class InputService : IInputService
    {
        private readonly IDataContext _context;
        private readonly IWirelessDeviceService _wirelessDeviceService;

        public InputService(IDataContext context, IWirelessDeviceService wirelessDeviceService)
        {
            _context = context;
            _wirelessDeviceService = wirelessDeviceService;
        }

        /// <summary>
        /// Rebuilt on every access; wireless sirens are included by device number, so a siren
        /// occupies a line number just as an input does.
        /// </summary>
        private List<uint> InputsIdsUsedCombined
        {
            get
            {
                var wiredInputs = _context.ObservableDevice.WiredInputs.Select(e => (uint)e.Id);
                var wirelessInputs = _context.ObservableDevice.WirelessInputs.Select(e => (uint)e.Id);
                var wirelessSiren = _context.ObservableDevice.WirelessOutputs.Select(e => e.WirelessDevice.Number);
                return wiredInputs.Concat(wirelessInputs).Concat(wirelessSiren).ToList();
            }
        }

        public IEnumerable<short> GetAvailableWiredLines()
        {
            // Candidates run from 0 to the wired count minus one, skipping lines used by an input
            // or siren or taken as LineIn by a smart device input. The query is lazy and
            // re-evaluated on each enumeration.
            var allLines = Enumerable.Range(0, _context.ObservableDevice.Counts.WiredInputs)
                .Where(i => !InputsIdsUsedCombined.Contains((uint)i))
                .Where(i => !_context.ObservableDevice.SmartDevices.OfType<ISmartDeviceInput>().Select(el => el.LineIn).Contains(i))
                .Select(i => (short)i);
            return allLines;
        }

        public IEnumerable<uint> GetAvailableWirelessLines()
        {
            // Wireless Zones
            var availableLinesAll = Enumerable.Range(_context.ObservableDevice.Counts.WiredInputs, _context.ObservableDevice.Counts.WirelessInputs);
            // Zones after wired Zones
            var availableLinesFirst = Enumerable.Range(0, _context.ObservableDevice.Counts.WiredInputs).Reverse();
            // All Zones order by, first wireless last Zones 
            var availableLines = availableLinesAll.Concat(availableLinesFirst);

            // Only used ids are removed here; smart device lines are not checked. With 8 wired and
            // 32 wireless lines, candidates run 8 to 39, then 7 down to 0.
            var availableAlarmLines = availableLines
                .Where(i => !InputsIdsUsedCombined.Contains((uint)i))
                .Select(i => (uint)i);
            return availableAlarmLines;
        }

        public short GetAvailableWiredLineId()
        {
            var availableZones = GetAvailableWiredLines();
            if (availableZones.Any())
            {
                return availableZones.First();
            }
            throw new MissingFieldException(Resource.AllZonesAreOccupied);
        }

        public uint GetAvailableWirelessLineId()
        {
            var availableZones = GetAvailableWirelessLines();
            if (availableZones.Any())
            {
                return availableZones.First();
            }
            // IsAvailableWirelessLine gives the same answer without the exception.
            throw new MissingFieldException(Resource.AllZonesAreOccupied);
        }

        public bool IsAvailableWirelessLine()
        {
            return GetAvailableWirelessLines().Any();
        }

        /// <summary>
        /// Each Alarm wired input below 8 adds one slot when input Id+8 is also in Alarm mode, and
        /// otherwise counts as available. Wireless inputs whose Id lies inside the wired range are
        /// then subtracted. Example: with 8 wired lines, inputs 0 and 8 in Alarm, input 1 alone in
        /// Alarm, and two wireless inputs below 8, the result is 8 + 1 - 2 + 1 = 8.
        /// </summary>
        public int GetMaxCountWired()
        {
            int countOfAlarmLines = _context.ObservableDevice.Counts.WiredInputs;

            var availableAll = 0;

            foreach (var wiredInput in _context.ObservableDevice.WiredInputs)
            {
                if (wiredInput.Id < 8 && wiredInput.Mode == InputMode.Alarm)
                {
                    var anyShared = _context.ObservableDevice.WiredInputs.Any(wi => wi.Id == (wiredInput.Id + 8) && wi.Mode == InputMode.Alarm);
                    if (anyShared)
                    {
                        countOfAlarmLines++;
                    }
                    else
                    {
                        availableAll++;
                    }
                }
            }

            var currentCountWirelessInBody = _context.ObservableDevice.WirelessInputs.Count(e => e.Id < _context.ObservableDevice.Counts.WiredInputs);

            return countOfAlarmLines - currentCountWirelessInBody + availableAll;
        }

        /// <summary>
        /// Keypads here are all wireless inputs that IsDetector rejects; sirens are deducted only
        /// when they share the zone pool.
        /// </summary>
        public int GetMaxCountDetectors()
        {
            var totalCount = _context.ObservableDevice.Counts.Zones;
            var wired = _context.ObservableDevice.WiredInputs.Count;
            var sirens = _context.ObservableDevice.Support.WirelessSirenWithZones ? _context.ObservableDevice.WirelessOutputs.Count : 0;
            var keypads = _context.ObservableDevice.WirelessInputs.Count(e => !_wirelessDeviceService.IsDetector(e.WirelessDevice)); 
            var pircams = _context.ObservableDevice.WirelessInputs.Count(e => _wirelessDeviceService.IsDetectorPircam(e.WirelessDevice));

            return (totalCount - wired - keypads - sirens - pircams);
        }

        public int GetMaxCountDetectorsPircam()
        {
            var totalCount = _context.ObservableDevice.Counts.WirelessInputsDetectorsPircam;
            var zones = _context.ObservableDevice.Counts.Zones;
            var wired = _context.ObservableDevice.WiredInputs.Count;
            var sirens = _context.ObservableDevice.WirelessOutputs.Count;
            // Unlike GetMaxCountDetectors, sirens are always deducted and every non-pircam
            // wireless input counts against the zones; the pircam limit caps the result.
            var keypads = _context.ObservableDevice.WirelessInputs.Count(e => !_wirelessDeviceService.IsDetectorPircam(e.WirelessDevice));

            return Math.Min(totalCount, zones - wired - keypads - sirens);
        }

        public int GetMaxCountKeypads()
        {
            var totalCount = _context.ObservableDevice.Counts.Zones;
            var wired = _context.ObservableDevice.WiredInputs.Count;
            var sirens = _context.ObservableDevice.WirelessOutputs.Count;
            // Every wireless input that is not a keypad reduces the zones left for keypads, and
            // the result never exceeds the keypad limit.
            var countDetectors = _context.ObservableDevice.WirelessInputs.Count(e => !_wirelessDeviceService.IsKeypad(e.WirelessDevice));

            return Math.Min(_context.ObservableDevice.Counts.WirelessKeypads, (totalCount - wired - countDetectors - sirens));
        }

        public int GetMaxCountSirens()
        {
            var wirelessOutputs = _context.ObservableDevice.Counts.WirelessOutputs;

            // Sirens that share zones are limited by the zones left after all wired and wireless
            // inputs: with 64 zones, 8 wired, 50 wireless and a cap of 8, only 6 remain.
            if (_context.ObservableDevice.Support.WirelessSirenWithZones)
            {
                var zones = _context.ObservableDevice.Counts.Zones;
                var wired = _context.ObservableDevice.WiredInputs.Count;
                var wireless = _context.ObservableDevice.WirelessInputs.Count;
                var maxCountWireless = zones - wired - wireless;

                wirelessOutputs = Math.Min(wirelessOutputs, maxCountWireless);
            }
            return wirelessOutputs;
        }

        public int GetCurrentCountWired()
        {
            return _context.ObservableDevice.WiredInputs.Count;
        }

        /// <summary>
        /// Counts glass, motion and generic detectors; pircam detectors are counted separately by
        /// GetCurrentCountDetectorsPircam.
        /// </summary>
        public int GetCurrentCountDetectors()
        {
            return _context.ObservableDevice.WirelessInputs.Count(c => c.WirelessDevice.Type == WirelessDeviceType.DetectorGlass || c.WirelessDevice.Type == WirelessDeviceType.MotionDetector || c.WirelessDevice.Type == WirelessDeviceType.Detector);
        }

        public int GetCurrentCountKeypads()
        {
            return _context.ObservableDevice.WirelessInputs.Count(c => c.WirelessDevice.Type == WirelessDeviceType.Keypad);
        }

        public int GetCurrentCountSirens()
        {
            return _context.ObservableDevice.WirelessOutputs.Count(c => c.WirelessDevice.Type == WirelessDeviceType.Siren);
        }

        public int GetCurrentCountDetectorsPircam()
        {
            return _context.ObservableDevice.WirelessInputs.Count(c => c.WirelessDevice.Type == WirelessDeviceType.MotionDetectorPircam);
        }
    }
}
