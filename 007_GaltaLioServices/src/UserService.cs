/*
 * Reads a device's user records out of raw byte buffers and finds free user slots.
 * DeserializeUsersFromNVTable takes an NV table dump: it drops a version-1 header, trims the data
 * to the expected size, and decodes it with the cryptography service. It then parses either full
 * records or the basic format. DeserializeUsers parses a plain users buffer of fixed 44-byte
 * records. Both methods hand devices flagged for old snap commands to DeserializeBasicUsers, which
 * tries a 16-byte layout and then a 20-byte layout with a CRC. The two top-level methods log
 * failures and return an empty list, while basic parsing throws UserException when no layout fits.
 */
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Users;
using GaltaLio.Exceptions;
using GaltaLio.Resources;
using GaltaLio.Services.Cryptography;
using GaltaLio.Utils;
using NLog;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace GaltaLio.Services
{
    public class UserService : IUserService
    {
        private readonly IDataContext _context;
        private readonly ICrcService _crcService;
        private readonly ICryptographyService _cryptographyService;
        private readonly Logger _logger;

        public UserService(IDataContext context, ICrcService crcService, ICryptographyService cryptographyService)
        {
            _context = context;
            _crcService = crcService;
            _cryptographyService = cryptographyService;
            _logger = LogManager.GetCurrentClassLogger();
        }

        /// <summary>
        /// Returns the lowest id from 0 to Counts.Users - 1 that no existing user holds. Except
        /// keeps the order of the range, so First gives the lowest free id. For example, with 4
        /// slots and users 0, 1 and 3 it returns 2. When every slot is taken it throws
        /// MissingFieldException with the resource message.
        /// </summary>
        public byte GetFirstIndex()
        {
            var ids = Enumerable.Range(0, _context.ObservableDevice.Counts.Users).Except(_context.ObservableDevice.Users.Select(e => (int)e.Id));

            if (ids.Any())
            {
                return (byte)ids.First();
            }

            throw new MissingFieldException(Resource.MaximumNumberOfUsers);
        }

        /// <summary>
        /// Non-CPX devices get an empty list. The result holds only active users whose stored id
        /// matches their slot.
        /// </summary>
        public List<User> DeserializeUsersFromNVTable(byte[] nvTableData, uint nvTableVersion, uint serial, IDevice device)
        {
            var result = new List<User>();

            if
            (
                !(device is ICpxDevice)
            )
            {
                return result;
            }

            // Version-1 tables start with a 4-byte prefix that is dropped here. Shorter data is
            // left as it is and is then rejected by the size check below.
            if (nvTableVersion == 1 && nvTableData.Length >= 4)
            {
                byte[] data = new byte[nvTableData.Length - 4];
                Array.Copy(nvTableData, 4, data, 0, nvTableData.Length - 4);
                nvTableData = data;
            }

            var cpxDevice = device as ICpxDevice;

            var maxCountUsers = cpxDevice.Counts.Users;
            var userRecordSizeInNVTable = cpxDevice.Properties.UserRecordSizeInNVTable;            

            // This is the expected table size, for example 32 users times 64 bytes gives 2048.
            // Shorter data gives an empty list, and longer data is cut to exactly this size before
            // decoding.
            var length = maxCountUsers * userRecordSizeInNVTable;

            if (nvTableData.Length < length)
                return result;

            // remove extra bytes
            if (nvTableData.Length > length)
            {
                byte[] copy = new byte[length];
                Array.Copy(nvTableData, 0, copy, 0, length);
                nvTableData = copy;
            }

            // Decoding uses the device serial and runs on the trimmed buffer.
            nvTableData = _cryptographyService.DecodeMemoryMap(nvTableData, serial);

            // The basic format is used when the old snap commands flag is set or when the device
            // does not support user names.
            bool useBasicUsers = device.Properties.Support.UserOldSnapCommands;

            if (!device.Properties.Support.UserName)
            {
                useBasicUsers = true; // microprocessor does not manage user names (no alf field)
            }

            try
            {
                if(useBasicUsers)
                {
                    // Errors are ignored per record, so a record that fails to parse is kept with
                    // an empty Code. Any UserException for the whole buffer falls to the outer
                    // catch and gives an empty list.
                    result = DeserializeBasicUsers(nvTableData, ignoreDeserializeErrors: true);
                }
                else
                {
                    // One buffer is reused for every slot. Slot i starts at offset i times the
                    // record size. Each record's first 4 bytes are skipped, and the next uint32
                    // must equal i, otherwise the slot is ignored.
                    byte[] userData = new byte[userRecordSizeInNVTable];

                    for (int i = 0; i < maxCountUsers; i++)
                    {
                        Array.Copy(nvTableData, i * userRecordSizeInNVTable, userData, 0, userRecordSizeInNVTable);
                        using (var stream = new MemoryStream(userData))
                        {
                            using (var reader = new BinaryReader(stream))
                            {
                                reader.ReadUInt32();
                                var id = reader.ReadUInt32();
                                if (id == i)
                                {
                                    // A failure in one record is swallowed so that the remaining
                                    // slots are still read.
                                    try
                                    {
                                        User user = new User(device);
                                        user.Id = (byte)id;
                                        user.Deserialize(reader);
                                        if (user.IsActive)
                                            result.Add(user);
                                    }                                    
                                    catch (Exception)
                                    {
                                    }                                    
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any other failure throws away the users already parsed.
                _logger.Error($"Cannot deserialize users: {ex}");
                return new List<User>();
            }

            return result;
        }

        /// <summary>
        /// Non-CPX devices get an empty list. Any exception is logged and also gives an empty list.
        /// </summary>
        public List<User> DeserializeUsers(byte[] usersData, IDevice device)
        {
            var result = new List<User>();

            if
            (
                !(device is ICpxDevice cpxDevice)
            )
            {
                return result;
            }

            int maxUsersCount = cpxDevice.Counts.Users;

            try
            {
                if (device.Properties.Support.UserOldSnapCommands)
                {
                    result = DeserializeBasicUsers(usersData);
                }
                else
                {
                    // Records are 44 bytes. If the buffer length is not a multiple of 44, each
                    // record is read with a 2-character id prefix. Otherwise the id is the running
                    // index, so 88 bytes give ids 0 and 1. Reading stops at the end of the stream
                    // or after Counts.Users records. Inactive records still use up an index.
                    int reclen = 44;

                    byte i = 0;

                    using (var stream = new MemoryStream(usersData))
                    {
                        bool recordsHaveIdPrefix = ((stream.Length % reclen) != 0);

                        using (var reader = new BinaryReader(stream))
                        {
                            while (stream.Length - stream.Position > 0 && i < maxUsersCount)
                            {
                                User user = new User(device);
                                // ReadChars(2) reads two characters using the reader's default
                                // UTF-8 encoding, then Converters.UTF8ToByte turns them into the
                                // id.
                                user.Id = recordsHaveIdPrefix ? Converters.UTF8ToByte(new string(reader.ReadChars(2))) : i;
                                user.Deserialize(reader);
                                if (user.IsActive)
                                    result.Add(user);
                                i++;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                _logger.Error($"Cannot deserialize users: {ex}");
                return new List<User>();
            }

            return result;
        }

        /// <summary>
        /// Tries the 16-byte layout without a CRC first, then the 20-byte layout with a CRC. A
        /// buffer whose length suits both, such as 80 bytes, is read as 20-byte records only if the
        /// 16-byte attempt throws. Each failed attempt is logged at Info level, and UserException
        /// is thrown when neither layout works.
        /// </summary>
        public List<User> DeserializeBasicUsers(byte[] usersData, bool ignoreDeserializeErrors=false)
        {
            List<User> result = null;

            try
            {
                result = TryDeserializeBasicUsers(usersData, ignoreDeserializeErrors: ignoreDeserializeErrors);
            }
            catch (Exception e)
            {
                _logger.Info("Deserialize BasicUsers: not 16 bytes per user (" + e.Message + ")");
            }

            if (result == null)
            {
                try
                {
                    result = TryDeserializeBasicUsers(usersData, true, ignoreDeserializeErrors: ignoreDeserializeErrors);
                }
                catch (Exception e)
                {
                    _logger.Info("Deserialize BasicUsers: not 20 bytes per user (" + e.Message + ")");
                }
            }

            if (result == null)
                throw new UserException("Unrecognized data format for CPX Basic Users");

            return result;
        }

        /// <summary>
        /// The buffer length must be a whole multiple of the record length. Each record is read
        /// from its own stream into a BasicUser. An accepted result must contain the admin user
        /// with id 0. When no admin is found it throws "No Admin user in the data", including when
        /// the buffer has no active users at all.
        /// </summary>
        private List<User> TryDeserializeBasicUsers(byte[] usersData, bool withCRC = false, bool ignoreDeserializeErrors = false)
        {
            var result = new List<User>();

            int reclen = withCRC ? 20 : 16;
            bool foundAdmin = false;

            try
            {
                if ((usersData.Length % reclen) != 0)
                {
                    throw new Exception(String.Format("Bad all users data length {0} for single user length {1}", usersData.Length, reclen));
                }

                byte i = 0;
                for (int pos = 0; pos < usersData.Length; pos += reclen)
                {
                    byte[] singleUserData = new byte[reclen];
                    Array.Copy(usersData, pos, singleUserData, 0, reclen);

                    using (var stream = new MemoryStream(singleUserData))
                    using (var reader = new BinaryReader(stream))
                    {
                        var user = new BasicUser(withCRC);

                        try
                        {
                            user.Deserialize(reader);
                        }
                        catch (Exception e)
                        {
                            if (ignoreDeserializeErrors)
                            {
                                // With errors ignored, a record that fails to parse gets an empty
                                // Code instead of aborting the whole layout.
                                user.Code = string.Empty;
                            }
                            else
                            {
                                throw e;
                            }
                        }

                        if (user.IsActive)
                        {
                            if (withCRC)
                            {
                                // Only active users are checked. The CRC32 covers bytes 4 to 19 of
                                // the 20-byte record and is compared with the stored CRC. A
                                // mismatch makes this layout attempt fail as a whole.
                                if (_crcService.GetCrc32(singleUserData, 4, reclen - 4) != user.CRC)
                                {
                                    throw new Exception(String.Format("User Id {0} bad CRC", user.Id));
                                }
                            }

                            result.Add(user);
                            if (user.Id == 0)
                            {
                                foundAdmin = true;
                            }
                        }
                    }

                    i++;
                }
            }
            catch (Exception e)
            {
                // Every failure inside the attempt, including a length mismatch or a bad CRC, is
                // wrapped as UserException. DeserializeBasicUsers catches it and moves on to the
                // next layout.
                throw new UserException("Cannot deserialize Basic Users: " + e.Message);
            }

            if (!foundAdmin)
            {
                throw new UserException("No Admin user in the data");
            }

            if (result.Count == 0)
            {
                throw new UserException("No users in the data");
            }

            return result;
        }
    }
}
