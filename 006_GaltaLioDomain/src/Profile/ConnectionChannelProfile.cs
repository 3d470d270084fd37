/*
 * Holds one connection profile: an index, a name, `Mcc` and `Mnc` codes, and the cellular and SMS
 * channel settings that belong to it.
 */
using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
using JetBrains.Annotations;

// ReSharper disable InconsistentNaming

namespace GaltaLio.Domain.Profile
{
    [PublicAPI]
    public class ConnectionChannelProfile : IConnectionChannelProfile
    {
        public int Index { get; set; }
        public bool IsDefault { get; set; }
        public string Name { get; set; }
        public string Mcc { get; set; }
        public string Mnc { get; set; }
        public CellularNetworkChannel CellularNetworkChannel { get; set; }
        public SmsModeChannel SmsChannel { get; set; }

        /// <summary>
        /// Both channel objects are created up front, so a new profile never exposes null channels
        /// to code that reads their settings.
        /// </summary>
        public ConnectionChannelProfile()
        {
            CellularNetworkChannel = new CellularNetworkChannel();
            SmsChannel = new SmsModeChannel();
        }
    }
}
