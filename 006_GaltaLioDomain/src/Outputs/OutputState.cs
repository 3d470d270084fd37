/*
 * Output on or off, valued 0 and 1, with descriptions.
 */
using System.ComponentModel;

namespace GaltaLio.Domain.Outputs
{
    public enum OutputState
    {
        [Description("Off")]
        Off,
        [Description("On")]
        On
    }
}
