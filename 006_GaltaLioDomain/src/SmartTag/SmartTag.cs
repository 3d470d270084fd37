using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.Users;
using GaltaLio.Domain.WirelessDevices;
using System;
using System.Collections.Generic;
using System.Linq;

namespace GaltaLio.Domain.SmartTag
{
	public class SmartTag : ISmartTag, IUserAssignableWirelessDevice, ICloneable
	{
		public uint Id { get; set; }

		public IUser User { get; set; }

		public WirelessDevice WirelessDevice { get; set; }

		public override bool Equals(object obj)
		{
			var other = obj as SmartTag;

			if (other == null)
			{
				return false;
			}

			// A null WirelessDevice or User on this tag equals only a null one on the
			// other object.
			return Id == other.Id &&
				   object.Equals(WirelessDevice, other.WirelessDevice) &&
					object.Equals(User, other.User);
		}


		/// <summary>
		/// Hashes on Id, which Equals also compares, so equal tags land in the same
		/// hash bucket.
		/// </summary>
		public override int GetHashCode()
		{
			return Id.GetHashCode();
		}

		public object Clone()
		{
			var tag = (ISmartTag)this;

			return new SmartTag
			{
				Id = tag.Id,
				User = tag.User?.Clone() as IUser,
				WirelessDevice = tag.WirelessDevice?.Clone() as WirelessDevice,

				SnapLSections = SnapLSections.Select(e => e.Clone() as SectionValue).ToList()
			};
		}

		#region LSections

		/// <summary>
		/// Cloned element by element, so edits to a clone's sections do not touch the original.
		/// </summary>
		public ICollection<SectionValue> SnapLSections { get; set; } = new List<SectionValue>();

		#endregion
	}
}
