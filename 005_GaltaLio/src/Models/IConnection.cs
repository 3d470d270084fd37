/*
 * A connection identified by a fixed Guid and a connection type, with a settable name.
 */
using System;
using GaltaLio.Domain.Connection;

namespace GaltaLio.Models
{
	public interface IConnection
	{
		Guid Id { get; }
		ConnectionType Type { get; }
		string Name { get; set; }
	}
}
