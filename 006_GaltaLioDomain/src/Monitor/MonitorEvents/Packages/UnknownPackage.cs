/*
 * Keeps an unrecognised package's type, while the base class reads and prints its raw bytes.
 */
namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
	public class UnknownPackage : MultiStatusPackage
	{

		public override MultiStatusPackageType Type { get; }

		public UnknownPackage(MultiStatusPackageType packageType)
		{
			Type = packageType;
		}

	}
}
