/*
 * Maps the mobile technology code in the payload onto a MobileTechType value.
 */
using System.IO;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
	public class MobileTechMultiStatusPackage : MultiStatusPackage
	{
		public override MultiStatusPackageType Type { get { return MultiStatusPackageType.MobileTech; } }

		public MobileTechType Value { get; private set; }

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);

			ulong enumValue = Functions.BytesToValue(Data);

			// Subtracting 1 from the unsigned code maps 1 to 2G, 2 to 3G and 3 to LTE. A code of 0
			// wraps to ulong.MaxValue and, like any code above 3, gives SIGNAL_NONE.
			switch (enumValue - 1)
			{
				case 0:
					Value = MobileTechType.SIGNAL_2G;
					break;
				case 1:
					Value = MobileTechType.SIGNAL_3G;
					break;
				case 2:
					Value = MobileTechType.SIGNAL_LTE;
					break;
				default:
					Value = MobileTechType.SIGNAL_NONE;
					break;
			}
		}

		public override string ToString()
		{
			return string.Format("{0} {1}", Type, Value);
		}
	}
}
