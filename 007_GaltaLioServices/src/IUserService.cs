/*
 * Gives the first user index and decodes user lists from raw bytes, either directly or from an NV
 * table whose version and serial number are passed in.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Users;

namespace GaltaLio.Services
{
    public interface IUserService
    {
        byte GetFirstIndex();

        List<User> DeserializeUsers(byte[] usersData, IDevice device);
        List<User> DeserializeUsersFromNVTable(byte[] usersData, uint nvTableVersion, uint serial, IDevice device);
    }
}
