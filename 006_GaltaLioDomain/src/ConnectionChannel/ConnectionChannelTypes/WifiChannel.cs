/*
 * Carries the Wi-Fi connection channel settings, a primary and a backup server with a priority
 * byte, and Clone gives the copy new server instances so that editing the copy leaves these
 * servers unchanged.
 */
#region Using Directives

using GaltaLio.Domain.Monitoring;

using System;

#endregion

namespace GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes
{
    public class WifiChannel : IChannel, ICloneable
    {
        public ChannelType Type => ChannelType.Wifi;

        public ServerBaseInfo PrimaryServer { get; set; }
        public ServerBaseInfo BackupServer { get; set; }

        public byte Priority { get; set; }

        public WifiChannel()
        {
            // The defaults mirror the other network channels: the primary is active and the backup
            // is inactive.
            PrimaryServer = new ServerBaseInfo { IsActive = true };
            BackupServer = new ServerBaseInfo();
        }

        public object Clone()
        {
            return new WifiChannel
            {
                PrimaryServer = (ServerBaseInfo)this.PrimaryServer.Clone(),
                BackupServer = (ServerBaseInfo)this.BackupServer.Clone(),
                Priority = this.Priority,
            };
        }
    }
}
