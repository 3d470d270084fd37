/*
 * A MiniProg connection: the constructor sets Type and a Group keyed by the numeric type value,
 * and Clone copies the name, id, selection and the same Port reference.
 */
using GaltaLio.Domain;
using GaltaLio.Models;
using GaltaLio.Utils;

namespace VALNOTEC.Config.Two.Desktop.Models
{
	public class MiniProgConnection : ConnectionWithPortBase
	{
		public MiniProgConnection()
		{
			Type = GaltaLio.Domain.Connection.ConnectionType.MiniProg;
			Group = new ModelGroup { GroupId = (long)Type, GroupTitle = Functions.EnumDescriptionToString(Type) };
		}

		public override object Clone()
		{
			return new MiniProgConnection
			{
				Name = Name.StringClone(),
				Port = Port,
				Id = Id,
				IsSelected = IsSelected
			};
		}
	}
}
