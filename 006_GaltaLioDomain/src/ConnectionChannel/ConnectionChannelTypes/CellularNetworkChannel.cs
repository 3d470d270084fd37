/*
 * Holds the settings of a cellular network connection channel: a primary and a backup server plus
 * a priority byte. Clone produces a copy whose two server objects are new instances made by their
 * own Clone.
 */
#region Using Directives

using GaltaLio.Domain.Monitoring;

using System;

#endregion

namespace GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes
{
    public class CellularNetworkChannel : IChannel, ICloneable
    {
        public ChannelType Type => ChannelType.CellularNetwork;

        public ServerBaseInfo PrimaryServer { get; set; }
        public ServerBaseInfo BackupServer { get; set; }
        public byte Priority { get; set; }

        public CellularNetworkChannel()
        {
            // A fresh channel starts with only the primary server marked active; the backup stays
            // inactive until it is set.
            PrimaryServer = new ServerBaseInfo { IsActive = true };
            BackupServer = new ServerBaseInfo();
        }

        public object Clone()
        {
            return new CellularNetworkChannel
            {
                PrimaryServer = (ServerBaseInfo)this.PrimaryServer.Clone(),
                BackupServer = (ServerBaseInfo)this.BackupServer.Clone(),
                Priority = this.Priority,
            };
        }
    }
}
