/*
 * Model that carries a settable ModelGroup it belongs to.
 */
using GaltaLio.Models;

namespace GaltaLio.Interfaces
{
	public interface IGroupedModel
	{
		ModelGroup Group { get; set; }
	}
}
