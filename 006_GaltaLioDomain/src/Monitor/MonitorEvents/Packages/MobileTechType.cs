/*
 * Names the mobile signal technology, from 0 for none up to 3 for LTE. SIGNAL_NONE carries an
 * empty Description text.
 */
using GaltaLio.Utils.Attributes;
using System.ComponentModel;

namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
    public enum MobileTechType
    {
        [Description("")]
        SIGNAL_NONE = 0,
        [Description("Signal2GInfo")]
        SIGNAL_2G = 1,
        [Description("Signal3GInfo")]
        SIGNAL_3G = 2,
        [Description("SignalLTEInfo")]
        SIGNAL_LTE = 3
    }
}
