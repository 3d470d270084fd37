/*
 * A connection channel profile: index, default flag, name, and Mcc and Mnc held as strings.
 */
namespace GaltaLio.Domain.Profile
{
    public interface IConnectionChannelProfile
    {
        int Index { get; set; }
        bool IsDefault { get; set; }
        string Name { get; set; }
        string Mcc { get; set; }
        string Mnc { get; set; }
    }
}
