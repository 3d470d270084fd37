/*
 * Models an SMS connection channel whose primary and backup entries are phone-number records
 * rather than address-and-port servers, together with a priority; Clone copies both records
 * through their own Clone.
 */
#region Using Directives

using GaltaLio.Domain.Monitoring;

using System;

#endregion

namespace GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes
{
    public class SmsModeChannel : IChannel, ICloneable
    {
        public ChannelType Type => ChannelType.Sms;

        public SmsModeServerBaseInfo PrimaryServer { get; set; }
        public SmsModeServerBaseInfo BackupServer { get; set; }
        public byte Priority { get; set; }

        public SmsModeChannel()
        {
            // Unlike the network channels, neither entry has an active flag to set, so both start
            // as empty records.
            PrimaryServer = new SmsModeServerBaseInfo();
            BackupServer = new SmsModeServerBaseInfo();
        }

        public object Clone()
        {
            return new SmsModeChannel
            {
                PrimaryServer = (SmsModeServerBaseInfo)this.PrimaryServer.Clone(),
                BackupServer = (SmsModeServerBaseInfo)this.BackupServer.Clone(),
                Priority = this.Priority,
            };
        }
    }
}
