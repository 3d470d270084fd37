// Stands in for the alarm control panel's Z-Wave (smart device) controller and its scene runner (the rest of the
// panel stand-in is AlarmPanel.cs). In smart pairing mode (Lp) a Z-Wave device whose button is pressed in range
// joins as a new node, in smart unpairing mode (Lu) a paired one whose button is pressed leaves; the detect request
// Lr then reports that device's database line, and "0" while no device has answered. Scenes run ("wx") are kept.
using System.Collections.Generic;
using System.Linq;

namespace PanelStandIn
{
    public partial class AlarmPanel
    {
        /// <summary>A Z-Wave node's database line id and serial section: the node number plus this offset.</summary>
        public const uint ZWaveOffset = 10000;
        private readonly Queue<string> _pressed = new Queue<string>();

        /// <summary>Names of the scenes the panel has run, in order.</summary>
        public List<string> ScenesRun { get; } = new List<string>();

        /// <summary>
        /// A Z-Wave device in range has its button pressed. It names itself by its line sections without the serial
        /// (class, Z-Wave data with an 'h' section, name), e.g. "CW,h1M271,h1T3,h1D1,n\"Plug\"".
        /// </summary>
        public void PressButton(string device)
        {
            lock (_lock)
            {
                _pressed.Enqueue(device);
            }
        }

        private void AnswerDetect(char type)
        {
            string line = null;
            if (_pressed.Count > 0 && (DatabaseMode == 'p' || DatabaseMode == 'u'))
            {
                var device = _pressed.Dequeue();
                var id = Lines.FirstOrDefault(l => l.Key > ZWaveOffset && l.Value.EndsWith("," + device)).Key;
                if (id == 0 && DatabaseMode == 'p')
                {
                    id = Enumerable.Range(1, 232).Select(n => ZWaveOffset + (uint)n).First(i => !Lines.ContainsKey(i));
                    Lines[id] = "N" + id + "," + device;
                }
                if (id != 0)
                {
                    line = id + ":" + Lines[id] + ";";
                }
                if (DatabaseMode == 'u')
                {
                    Lines.Remove(id);
                }
            }
            Send("Lr", Ascii(type + "1:" + (line ?? "0")));
        }
    }
}
