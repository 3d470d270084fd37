/*
 * Builds fresh ConnectionChannelProfile objects with empty Mcc and Mnc. GetProfile makes a
 * non-default profile at the given index, while GetDefaultProfile uses index -1 with IsDefault
 * set, which sets it apart from profiles built with a non-negative index.
 */
using GaltaLio.Domain.Profile;

namespace GaltaLio.Core.Factories
{
	public static class ConnectionChannelProfileFactory
	{
		/// <summary>
		/// The index is not checked, so any value, negative included, is stored as given.
		/// </summary>
		public static ConnectionChannelProfile GetProfile(int index)
		{
			return new ConnectionChannelProfile
			{
				Index = index,
				IsDefault = false,
				Mcc = string.Empty,
				Mnc = string.Empty
			};
		}

		public static ConnectionChannelProfile GetDefaultProfile()
		{
			return new ConnectionChannelProfile
			{
				Index = -1,
				IsDefault = true,
				Mcc = string.Empty,
				Mnc = string.Empty
			};
		}
	}
}
