/*
 * A list of DeviceModule values, created empty or as a copy of the items of another sequence.
 */
using System.Collections.Generic;
using GaltaLio.Tcl;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Device
{
    public class DeviceModules : List<DeviceModule>
    {
        public DeviceModules()
        {
        }

        public DeviceModules(IEnumerable<DeviceModule> other) : base(other)
        {
        }
    }
}
