/*
 * Model that exposes a short display name as a read-only string.
 */
namespace GaltaLio.Interfaces
{
	public interface IDisplayNameShortModel
	{
		string DisplayNameShort { get; }
	}
}
