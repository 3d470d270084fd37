/*
 * Wired transmitter output settings: reaction time, the watchdog and signal-loss conditions that
 * activate the output, activating phone numbers, and per-input activation states.
 */
using System.Collections.Generic;

namespace GaltaLio.Domain.Outputs
{
    public interface ITransmitterWiredOutput:IOutput
    {
        uint ReactionTime { get; set; }
        bool ActivateWhenMobileDataWatchdog { get; set; }
        bool ActivateWhenMobileNetworkWatchdog { get; set; }
        bool ActivateWhenEthernetWatchdog { get; set; }
        bool ActivateWhenNoConnectionToServer { get; set; }
        bool ActivateWhenWifiDataWatchdog { get; set; }
        bool ActivateWhenNoWifiSignal { get; set; }
        bool ActivateWhenNoGsmSignal { get; set; }
        /// <summary>
        /// Phone numbers are plain strings; this interface imposes no format on them.
        /// </summary>
        IList<string> ActivatePhoneNumbers { get; set; }
        IList<ActiveOutputByInputStates> ActiveOutputByInputStates { get; set; }
    }
}
