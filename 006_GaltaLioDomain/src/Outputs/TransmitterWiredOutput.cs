using JetBrains.Annotations;
using System.Collections.Generic;
using System.Linq;

namespace GaltaLio.Domain.Outputs
{
    [PublicAPI]
    public class TransmitterWiredOutput : ITransmitterWiredOutput
    {
        /// <summary>
        /// ID.
        /// </summary>
        public ushort Id { get; set; }

        /// <summary>
        /// Active partitions.
        /// </summary>
        public IDictionary<short, bool> Partitions { get; set; }

        /// <summary>
        /// Reaction time.
        /// </summary>
        public uint ReactionTime { get; set; }

        /// <summary>
        /// Activate when mobile data watchdog.
        /// </summary>
        public bool ActivateWhenMobileDataWatchdog { get; set; }

        /// <summary>
        /// Activate when mobile network watchdog.
        /// </summary>
        public bool ActivateWhenMobileNetworkWatchdog { get; set; }

        /// <summary>
        /// Activate when ethernet watchdog.
        /// </summary>
        public bool ActivateWhenEthernetWatchdog { get; set; }

        /// <summary>
        /// Activate when no connection to server.
        /// </summary>
        public bool ActivateWhenNoConnectionToServer { get; set; }

        /// <summary>
        /// Activate when no GSM signal.
        /// </summary>
        public bool ActivateWhenNoGsmSignal { get; set; }

        /// <summary>
        /// Activate when wifi data watchdog.
        /// </summary>
        public bool ActivateWhenWifiDataWatchdog { get; set; }

        /// <summary>
        /// Activate when no wifi signal.
        /// </summary>
        public bool ActivateWhenNoWifiSignal { get; set; }

        /// <summary>
        /// Activate phone numbers.
        /// </summary>
        public IList<string> ActivatePhoneNumbers { get; set; }

        /// <summary>
        /// Active output by input states.
        /// </summary>
        public IList<ActiveOutputByInputStates> ActiveOutputByInputStates { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="GaltaLio.Domain.Outputs.TransmitterWiredOutput"/> class.
        /// </summary>
        public TransmitterWiredOutput()
        {
            // All collections start empty so Equals and Clone can read their Count without null
            // checks.
            Partitions = new Dictionary<short, bool>();
            ActiveOutputByInputStates = new List<ActiveOutputByInputStates>();
            ActivatePhoneNumbers = new List<string>();
        }

        /// <summary>
        /// Determines whether the specified <see cref="object"/> is equal to the current
        /// <see cref="GaltaLio.Domain.Outputs.TransmitterWiredOutput"/>.
        /// </summary>
        /// <param name="obj">The <see cref="object"/> to compare with the current
        /// <see cref="GaltaLio.Domain.Outputs.TransmitterWiredOutput"/>.</param>
        /// <returns><c>true</c> if the specified <see cref="object"/> is equal to the current
        /// <see cref="GaltaLio.Domain.Outputs.TransmitterWiredOutput"/>; otherwise, <c>false</c>.</returns>
        public override bool Equals(object obj)
        {
            var other = obj as TransmitterWiredOutput;
            if (other == null)
            {
                return false;
            }

            // Only partitions mapped to true take part, so {1: false} equals an empty dictionary.
            // Keys are compared pairwise in enumeration order, so the same true keys inserted in a
            // different order can compare unequal.
            var thisTrueList = Partitions.Where(e => e.Value).ToList();
            var otherTrueList = other.Partitions.Where(e => e.Value).ToList();

            if (thisTrueList.Count() != otherTrueList.Count())
            {
                return false;
            }

            for (var j = 0; j < thisTrueList.Count(); j++)
            {
                if (thisTrueList.ElementAt(j).Key != otherTrueList.ElementAt(j).Key)
                {
                    return false;
                }
            }

            // States are compared pairwise in list order with the != operator, so the same states
            // in another order are unequal.
            if (ActiveOutputByInputStates.Count != other.ActiveOutputByInputStates.Count)
            {
                return false;
            }

            for (var i = 0; i < ActiveOutputByInputStates.Count; i++)
            {
                if (ActiveOutputByInputStates[i] != other.ActiveOutputByInputStates[i])
                {
                    return false;
                }
            }

            if (ActivatePhoneNumbers.Count != other.ActivatePhoneNumbers.Count)
            {
                return false;
            }

            // Phone numbers compare by position and exact string value; order and duplicates both
            // matter.
            for (var i = 0; i < ActivatePhoneNumbers.Count; i++)
            {
                if (ActivatePhoneNumbers[i] != other.ActivatePhoneNumbers[i])
                {
                    return false;
                }
            }

            // Scalar fields are checked last, after the collection comparisons.
            if (Id != other.Id
            || ReactionTime != other.ReactionTime
            || ActivateWhenEthernetWatchdog != other.ActivateWhenEthernetWatchdog
            || ActivateWhenMobileDataWatchdog != other.ActivateWhenMobileDataWatchdog
            || ActivateWhenMobileNetworkWatchdog != other.ActivateWhenMobileNetworkWatchdog
            || ActivateWhenNoConnectionToServer != other.ActivateWhenNoConnectionToServer
            || ActivateWhenNoGsmSignal != other.ActivateWhenNoGsmSignal
            || ActivateWhenNoWifiSignal != other.ActivateWhenNoWifiSignal
            || ActivateWhenWifiDataWatchdog != other.ActivateWhenWifiDataWatchdog)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Serves as a hash function for a <see cref="GaltaLio.Domain.Outputs.TransmitterWiredOutput"/> object.
        /// </summary>
        /// <returns>A hash code for this instance that is suitable for use in hashing algorithms and data structures such as a hash table.</returns>
        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        /// <summary>
        /// Partitions, phone numbers and input states get new collections; the items inside are
        /// shared with the source.
        /// </summary>
        public object Clone()
        {
            ITransmitterWiredOutput item = this;
            return new TransmitterWiredOutput
            {
                Id = item.Id,
                ReactionTime = item.ReactionTime,
                Partitions = new Dictionary<short, bool>(item.Partitions),
                ActivateWhenEthernetWatchdog = item.ActivateWhenEthernetWatchdog,
                ActivateWhenMobileNetworkWatchdog = item.ActivateWhenMobileNetworkWatchdog,
                ActivateWhenMobileDataWatchdog = item.ActivateWhenMobileDataWatchdog,
                ActivateWhenNoGsmSignal = item.ActivateWhenNoGsmSignal,
                ActivateWhenWifiDataWatchdog = item.ActivateWhenWifiDataWatchdog,
                ActivateWhenNoWifiSignal = item.ActivateWhenNoWifiSignal,
                ActivateWhenNoConnectionToServer = item.ActivateWhenNoConnectionToServer,
                ActivatePhoneNumbers = new List<string>(item.ActivatePhoneNumbers),
                ActiveOutputByInputStates = new List<Outputs.ActiveOutputByInputStates>(item.ActiveOutputByInputStates)
            };
        }
    }
}
