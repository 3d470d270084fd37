/*
 * Describes an Ethernet connection channel as a primary server, a backup server and a priority,
 * and reports its kind through the fixed Type value; Clone rebuilds both servers through their own
 * Clone.
 */
#region Using Directives

using GaltaLio.Domain.Monitoring;

using System;

#endregion

namespace GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes
{
    public class EthernetChannel : IChannel, ICloneable
    {
        public ChannelType Type => ChannelType.Ethernet;

        public ServerBaseInfo PrimaryServer { get; set; }
        public ServerBaseInfo BackupServer { get; set; }
        public byte Priority { get; set; }

        public EthernetChannel()
        {
            PrimaryServer = new ServerBaseInfo { IsActive = true };
            BackupServer = new ServerBaseInfo();
        }

        public object Clone()
        {
            // Type is computed, so only the servers and Priority need copying; both servers must
            // be non-null or the Clone calls throw.
            return new EthernetChannel
            {
                PrimaryServer = (ServerBaseInfo)this.PrimaryServer.Clone(),
                BackupServer = (ServerBaseInfo)this.BackupServer.Clone(),
                Priority = this.Priority,
            };
        }
    }
}
