/*
 * Classifies an IP setting as DHCP or static, either from its text or from an IpType value.
 */
using GaltaLio.Domain.Monitoring;
namespace GaltaLio.Domain.Monitoring
{
    public class IpUtils
    {
        public static bool IsDhcp(string ip)
        {
            ip = ip?.Trim();
            return (string.IsNullOrEmpty(ip) || ip == "0.0.0.0" || ip == "255.255.255.255");
        }
        public static bool IsDhcp(IpType ipType)
        {
            return (ipType == IpType.DHCP);
        }

        public static IpType GetIpType(string ip)
        {
            if (IsDhcp(ip)) { return IpType.DHCP; }
            return IpType.Static;

        }
    }
}
