/*
 * Abstract Device base that ActiveGuard derives from, adding no members.
 */
namespace GaltaLio.Domain.Device.Ag
{
    public abstract class AgDevice : Device
    {
        protected AgDevice()
        {
        }
    }
}
