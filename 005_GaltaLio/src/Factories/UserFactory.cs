/*
 * Builds User objects: the administrator with a fixed code, new users with random codes that pass
 * an availability check against the codes already in use, copies of existing users, and
 * placeholders with the unassigned id. Random codes come from one shared cryptographic generator
 * through rejection sampling, so every code in range is equally likely.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Users;
using GaltaLio.Resources;
using GaltaLio.Utils;

namespace GaltaLio.Factories
{
	public static class UserFactory
	{
		/// <summary>
		/// Id for a slot with no user; both GetUnassignedUser overloads use it.
		/// </summary>
		public static readonly byte UnassignedUserId = 0xFF;

		public static readonly byte AdminUserId = 0;

		// The name field holds its terminating zero.
		public static readonly int MaxUserNameLenght = User.NameSize - 1;
		private static readonly char AdminCodeChar = '1';
		private static readonly RandomNumberGenerator rng = RandomNumberGenerator.Create();

		/// <summary>
		/// The admin code repeats '1' codeLength times, so a length of 4 gives "1111". A null Admin
		/// resource becomes an empty name.
		/// </summary>
		public static User GetAdministrator(int partitionsCount, int codeLength = 4)
		{
			return new User
			{
				Id = AdminUserId,
				Name = Resource.Admin ?? "",
				PhoneNumber = "",
				Category = UserCategoryType.Administrator,
				Code = new string(AdminCodeChar, codeLength),
				Partitions = GaltaLio.Domain.Partitions.PartitionsAccess.GetAdminPartitionsAccess(partitionsCount),
			};
		}

		public static User GetUser(byte id, IEnumerable<string> usedCodes, int codeLength = 4)
		{
			string code;
			// The largest number with codeLength digits, 9999 for 4. codeLength must be 1 to 9,
			// because int.Parse rejects an empty string and ten nines overflow int.
			int max = int.Parse(new string('9', codeLength));
			string stringFormat = $"D{codeLength}";

			// Draws again until every used code passes Functions.IsAvialableCode against the
			// candidate; if no candidate can pass, the loop keeps drawing.
			do
			{
				// NextRandom excludes max, so 4 digits yield 0 to 9998, padded to four places: 42
				// becomes "0042".
				code = NextRandom(0, max).ToString(stringFormat);
			} while (!usedCodes.All(c => Functions.IsAvialableCode(code, c)));

			return new User
			{
				Id = id,
				Name = "",
				PhoneNumber = "",
				Category = UserCategoryType.NoDisarm,
				Code = code
			};
		}

		/// <summary>
		/// Copies Id, Name, Category, Code and Partitions, leaving other fields at User's defaults.
		/// The dictionary is new, so editing the copy's partitions leaves the source untouched.
		/// </summary>
		public static User GetUser(IUser user)
		{
			return new User
			{
				Id = user.Id,
				Name = user.Name.StringClone(),
				Category = user.Category,
				Code = user.Code.StringClone(),
				Partitions = new Dictionary<int, byte>(user.Partitions)
			};
		}

		public static User GetUser(IDevice device, IUser user)
		{
			return new User(device)
			{
				Id = user.Id,
				Name = user.Name.StringClone(),
				Category = user.Category,
				Code = user.Code.StringClone(),
				Partitions = new Dictionary<int, byte>(user.Partitions)
			};
		}

		/// <summary>
		/// Makes the same copy as GetUser(IUser), but as a BasicUser returned as a User.
		/// </summary>
		public static User GetBasicUser(IUser user)
		{
			return new BasicUser(false)
			{
				Id = user.Id,
				Name = user.Name.StringClone(),
				Category = user.Category,
				Code = user.Code.StringClone(),
				Partitions = new Dictionary<int, byte>(user.Partitions)
			};
		}

		public static IUser GetUnassignedUser()
		{
			var user = new User
			{
				Id = UnassignedUserId,
				Name = string.Empty,
				Category = UserCategoryType.NoDisarm,
				Code = "",
			};

			return user;
		}

		public static IUser GetUnassignedUser(IDevice device)
		{
			var user = new User(device)
			{
				Id = UnassignedUserId,
				Name = string.Empty,
				Category = UserCategoryType.NoDisarm,
				Code = "",
			};

			return user;
		}

		/// <summary>
		/// Returns a uniform value from minValue up to but not including maxValue, or minValue when
		/// the range is empty.
		/// </summary>
		private static int NextRandom(int minValue, int maxValue)
		{
			if (maxValue <= minValue)
			{
				return minValue;
			}

			uint range = (uint)(maxValue - minValue);
			// The largest multiple of range that fits in a uint. Draws at or above it are retried
			// so that value % range has no bias. For a range of 9999 the limit is 4,294,960,461,
			// and the top 6,834 values are redrawn.
			uint limit = range * (uint.MaxValue / range);
			byte[] buffer = new byte[4];
			uint value;

			do
			{
				rng.GetBytes(buffer);
				value = BitConverter.ToUInt32(buffer, 0);
			} while (value >= limit);

			return minValue + (int)(value % range);
		}
	}
}
