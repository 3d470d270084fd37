/*
 * An SpProg connection with a second InformationPort. Clone copies both ports by reference, so the
 * clone and the original share the same Port objects, while the name goes through StringClone.
 */
using GaltaLio.Domain;
using GaltaLio.Models;
using GaltaLio.Utils;

namespace VALNOTEC.Config.Two.Desktop.Models
{
	public class SpProgConnection : ConnectionWithPortBase
	{
		public Port InformationPort { get; set; }

		public SpProgConnection()
		{
			Type = GaltaLio.Domain.Connection.ConnectionType.SpProg;
			Group = new ModelGroup { GroupId = (long)Type, GroupTitle = Functions.EnumDescriptionToString(Type) };
		}

		public override object Clone()
		{
			return new SpProgConnection
			{
				Name = Name.StringClone(),
				Port = Port,
				InformationPort = InformationPort,
				Id = Id,
				IsSelected = IsSelected
			};
		}
	}
}
