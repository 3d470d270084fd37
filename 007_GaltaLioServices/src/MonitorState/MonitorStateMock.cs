using System.Collections.Generic;
using System.Linq;
using System.Timers;

namespace GaltaLio.Services.MonitorState
{
    public class MonitorStateMock : MonitorState
    {
        /// <summary>
        /// Interval between generated packages, converted to milliseconds in InitTimer.
        /// </summary>
        private const int SECONDS_BETWEEN_PACKAGES = 3;

        private int _nextPackageIndex;

        private bool _isStarted;
        
        private Timer _timer;
                
        /// <summary>
        /// The arrays are stored once and their first byte is rewritten in place on every send.
        /// </summary>
        private readonly ICollection<byte[]> _packages = new List<byte[]>
        {
            new byte[] {0x00, 0x0F, 0xE1, 0x0D, 0x68, 0x03, 0x00, 0x00, 0x00, 0x24, 0x01, 0x17, 0x02, 0x00, 0x00},
            new byte[] {0x00, 0x0F, 0xE1, 0x0D, 0x68, 0x03, 0x00, 0x00, 0x00, 0x24, 0x01, 0x17, 0x02, 0x01, 0x01},
            new byte[] {0x00, 0x0F, 0xE1, 0x0D, 0x68, 0x03, 0x00, 0x00, 0x00, 0x24, 0x01, 0x17, 0x02, 0x07, 0x07},
            new byte[] {0x00, 0x0F, 0xE1, 0x0D, 0x68, 0x03, 0x00, 0x00, 0x00, 0x24, 0x01, 0x17, 0x02, 0x1F, 0x0F},
            new byte[] {0x00, 0x0F, 0xE1, 0x0D, 0x68, 0x03, 0x00, 0x00, 0x00, 0x24, 0x01, 0x17, 0x02, 0x1F, 0x07},
        };

        public MonitorStateMock(ICrcService crcService, IBinarySerializeService serializeService) : base(crcService, serializeService)
        {
            
        }

        /// <summary>
        /// The first call starts the generator, and every call, including the generated ones, is
        /// passed to the base class.
        /// </summary>
        public override void Feed(byte[] input, bool withFrameMark)
        {
            if (!_isStarted)
            {
                _isStarted = true;
                _nextPackageIndex = 0;
                InitTimer();
            }

            base.Feed(input, withFrameMark);
        }

        /// <summary>
        /// Each call creates and starts another timer, and the previous one keeps running.
        /// </summary>
        public void InitTimer()
        {
            _timer = new Timer();
            _timer.Elapsed += (sender, e) => AddNextEvent();
            _timer.Interval = SECONDS_BETWEEN_PACKAGES*1000;
            _timer.Start();
        }

        /// <summary>
        /// Runs from the timer's Elapsed event, which System.Timers raises on a thread-pool thread.
        /// </summary>
        private void AddNextEvent()
        {
            var package = GetNextPackage();
            SetCrc(package);
            // Goes through the override, but _isStarted is already set, so no further timer is
            // created.
            Feed(package, false);
        }

        private byte[] GetNextPackage()
        {
            // Wraps back to the first package after the last one.
            if (_nextPackageIndex >= _packages.Count)
            {
                _nextPackageIndex = 0;
            }

            var package = _packages.ElementAt(_nextPackageIndex);
            _nextPackageIndex++;

            return package;
        }

        private void SetCrc(byte[] input)
        {
            // The CRC covers every byte except the first, and the result is stored in the first
            // byte.
            byte crcByte = _crcService.GetCrc8(input.Skip(1).Take(input.Length - 1));
            input[0] = crcByte;
        }
    }
}
