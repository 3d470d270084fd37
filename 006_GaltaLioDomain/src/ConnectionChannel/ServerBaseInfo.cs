/*
 * Stores one server endpoint as an active flag with the address and port kept as strings. Clone
 * returns a new instance that carries the same flag and both strings passed through
 * Functions.StringClone.
 */
#region Using Directives

using GaltaLio.Utils;

using System;

#endregion

namespace GaltaLio.Domain.ConnectionChannel
{
    public class ServerBaseInfo : ICloneable
    {
        public bool IsActive { get; set; }
        public string Address { get; set; }
        public string Port { get; set; }

        public object Clone()
        {
            return new ServerBaseInfo
            {
                IsActive = this.IsActive,
                Address = Functions.StringClone(this.Address),
                Port = Functions.StringClone(this.Port),
            };
        }
    }
}
