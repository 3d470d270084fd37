/*
 * Pairs a configuration with a function from a byte array and two integers to uint.
 */
using System;

namespace GaltaLio.Tcl.Domain.Configuration
{
    public class SmartHomeConfigurationInputModel
    {
        public SmartHomeConfiguration Configuration { get; set; }
        public Func<byte[], int, int, uint> HashFunction { get; set; }
    }
}
