/*
 * Gsm to Wifi take the values 0 to 3. Unknown is fixed at 0xff, the highest byte value.
 */
namespace GaltaLio.Domain.MemoryMap.Params.ParamTypes.CustomParams
{
    public enum WatchdogType
    {
        Gsm,
        Gprs,
        Ethernet,
        Wifi,

        Unknown = 0xff
    }
}
