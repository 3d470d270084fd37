using GaltaLio.Domain.Device;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// A page that fills its fields from the configuration held in memory; validates says whether
    /// the fields are checked while they are filled.
    /// </summary>
    public interface IContextUpdater
    {
        void UpdateContext(IDevice device, bool validates = true);
    }
}
