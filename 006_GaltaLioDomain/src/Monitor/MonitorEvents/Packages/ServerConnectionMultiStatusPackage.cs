/*
 * Reads the server connection package as one number from the payload bytes: zero means
 * Disconnected, and any other value, such as 1 or 2, means Connected.
 */
using System;
using System.IO;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
	public class ServerConnectionMultiStatusPackage : MultiStatusPackage
	{
		public override MultiStatusPackageType Type { get { return MultiStatusPackageType.ServerConn; } }

		public ServerStatusType ConnectionStatus { get; set; }

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);

			ulong enumValue = Functions.BytesToValue(Data);

			ConnectionStatus = enumValue == 0 ? ServerStatusType.Disconnected : ServerStatusType.Connected;
		}

		public override string ToString()
		{
			return string.Format("{0} {1}", Type, ConnectionStatus.ToString());
		}
	}
}
