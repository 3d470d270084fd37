/*
 * Carries its sender and the ChannelType to update; the private setter means the channel is fixed
 * at construction.
 */
using GaltaLio.Domain.Monitoring;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
    public class ConnectionProfilesChangedMessage : MvxMessage
    {
        public ChannelType ChannelToUpdate { get; private set; }

        public ConnectionProfilesChangedMessage(object sender, ChannelType updateChannel) : base(sender)
        {
            ChannelToUpdate = updateChannel;
        }
    }
}
