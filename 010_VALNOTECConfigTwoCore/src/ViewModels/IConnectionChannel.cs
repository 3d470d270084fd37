using GaltaLio.Domain.Monitoring;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// A connection channel page; the left menu shows it while its channel is selected.
    /// </summary>
    public interface IConnectionChannel
    {
        ChannelType ChannelType { get; }

        bool IsShown { get; set; }
    }
}
