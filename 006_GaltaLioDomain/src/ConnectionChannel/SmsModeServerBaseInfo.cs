/*
 * Holds a single phone number for an SMS channel entry; Clone returns a new record with the number
 * passed through Functions.StringClone.
 */
#region Using Directives

using System;

using GaltaLio.Utils;

#endregion

namespace GaltaLio.Domain.ConnectionChannel
{
    public class SmsModeServerBaseInfo : ICloneable
    {
        public String PhoneNumber { get; set; }

        public object Clone()
        {
            return new SmsModeServerBaseInfo
            {
                PhoneNumber = Functions.StringClone(this.PhoneNumber),
            };
        }
    }
}
