/*
 * Wraps a ChannelState and derives a color key, a status text and an icon name from its Enabled,
 * KnowState, Connected, Errors, Active and Type values. Each value is worked out again on every
 * read, and the class raises no change notification for any of them.
 */
namespace SelriRix.Core.Models.Monitor
{
    using GaltaLio.Domain.Monitor.MonitorEvents.MultiStatus.MultiStatusPackages.ChannelState;
    using GaltaLio.Domain.Monitoring;
    using GaltaLio.Resources;
    using MvvmCross.ViewModels;

    public class ChannelStateModel : MvxViewModel
    {
        private readonly ChannelState _channelState;

        public ChannelType Type => _channelState.Type;

        public bool Active => _channelState.Active;

        public string ActiveText => Resource.Active2;

        public string Icon => GetIcon();

        public string Color => GetColor();

        public string State => GetState();

        /// <summary>
        /// An enabled channel whose state is not yet known, whatever its Connected or Errors
        /// values.
        /// </summary>
        private bool UnknownState => _channelState.Enabled && !_channelState.KnowState;

        private bool ErrorsDuringConnection => _channelState.Enabled && _channelState.KnowState && _channelState.Connected && _channelState.Errors;

        private bool ConnectedCorrectly => _channelState.Enabled && _channelState.KnowState && _channelState.Connected && !_channelState.Errors;

        public ChannelStateModel(ChannelState channelState)
        {
            _channelState = channelState;
        }

        private string GetColor()
        {
            if (UnknownState)
            {
                return "MonitorChannelStateDontKnowState";
            }

            // Example: a channel that is enabled, known, connected, error-free and active gives
            // "MonitorChannelStateConnectedCorrectlyActive". A disabled channel, or one that is
            // known but not connected, falls through to the don't-know key.
            return ErrorsDuringConnection ? "MonitorChannelStateErrors" :
                    ConnectedCorrectly ? _channelState.Active ? "MonitorChannelStateConnectedCorrectlyActive" :
                    "MonitorChannelStateConnectedCorrectly" : "MonitorChannelStateDontKnowState";
        }

        private string GetState()
        {
            if (UnknownState)
            {
                return Resource.UnknownStatus;
            }

            // Unlike GetColor, a disabled or unconnected channel gives empty text here, not the
            // unknown status.
            return ErrorsDuringConnection ? Resource.NoConnectivity :
                    ConnectedCorrectly ? Resource.ConnectivityCorrect : string.Empty;
        }

        private string GetIcon()
        {
            string icon;
            // Channel types not listed here get "NoneIcon".
            switch (_channelState.Type)
            {
                case ChannelType.CellularNetwork:
                {
                    icon = "RadioTower";
                    break;
                }
                case ChannelType.Ethernet:
                {
                    icon = "EthernetCable";
                    break;
                }
                case ChannelType.Sms:
                {
                    icon = "MessageTextOutline";
                    break;
                }
                case ChannelType.Wifi:
                {
                    icon = "Wifi";
                    break;
                }
                default:
                {
                    icon = "NoneIcon";
                    break;
                }
            }

            return icon;
        }
    }
}
