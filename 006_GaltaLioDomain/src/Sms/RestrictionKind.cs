/*
 * Who incoming SMS are accepted from, with explicit values: anyone 0, nobody 1, selected numbers
 * 2.
 */
using GaltaLio.Domain.Device.Events;
using System.ComponentModel;

namespace GaltaLio.Domain.Sms
{
    public enum RestrictionKind
    {
        [Description("FromAnyone")]
        FromAnyone = 0,
        [Description("DoNotAccept")]
        DoNotAccept = 1,
        [Description("FromSelectedNumbers")]
        FromSelectedNumbers = 2
    }
}
