/*
 * Groups parameters into three sets with implicit values Settings = 0, Users = 1 and
 * DevicesWithZone = 2.
 */
namespace GaltaLio.Domain.MemoryMap.Params
{
    public enum ParamGroup
    {
        Settings,
        Users,
        DevicesWithZone
    }
}
