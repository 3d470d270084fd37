/*
 * Numbers the device information items. FirmwareVersion is 0, the ScmdId members hold fixed
 * numbers from 1 to 48 with gaps, FirmwareReferenceKey stands at 68, and a last block runs without
 * gaps from 100 to 120.
 */
namespace GaltaLio.Domain.Device
{
    public enum DeviceInfo
    {
        /// <summary>
        /// (nrOfIds) Firmware version
        /// </summary>
        FirmwareVersion,

        /// <summary>
        /// Starting at 1, right after FirmwareVersion's implicit 0, keeps every member's number
        /// distinct. The gaps are 18 to 22, 25 and 26, 30 to 32, and 40 to 43.
        /// </summary>
        ScmdIdBootVersion = 1,
        ScmdIdFlashSize = 2,
        ScmdIdSerial = 3,
        ScmdIdSerialh = 4,
        ScmdIdProdVendId = 5,
        ScmdIdProdId = 6,
        ScmdIdProdVer = 7,
        ScmdIdProdDesc = 8,
        ScmdIdBoardVendId = 9,
        ScmdIdBoardId = 10,
        ScmdIdBoardVer = 11,
        ScmdIdBoardDesc = 12,
        ScmdIdEflashSize = 13,
        ScmdIdEflashPageSize = 14,
        ScmdIdEflashSigned = 15,
        ScmdIdConfigEncoded = 16,
        ScmdIdSnapMaxDataSize = 17,
        ScmdIdMapBlockSize = 23,
        ScmdIdSnapSoftModules = 24,
        ScmdIdEfifoBegin = 27,
        ScmdIdEfifoEnd = 28,
        ScmdIdLxEfifoBegin = 29,
        ScmdIdSysEventsBegin = 33,
        ScmdIdSysEventsEnd = 34,
        ScmdIdEventsBegin = 35,
        ScmdIdEventsEnd = 36,
        ScmdIdEvents2Begin = 37,
        ScmdIdEvents2End = 38,
        ScmdIdEfifoVersion = 39,
        ScmdIdRefString = 44,
        ScmdIdNvtableVersion = 45,
        ScmdIdUsersBegin = 46,
        ScmdIdUsersEnd = 47,
        /// <summary>
        /// Its value 48 is one past ScmdIdUsersEnd = 47, the highest ScmdId member.
        /// </summary>
        ScmdNrOfIds = 48,

        /// <summary>
        /// Stands alone at 68, between the ScmdId range and the block from 100.
        /// </summary>
        FirmwareReferenceKey = 68,

        // Items the services ask for that have no number above; numbered here from 100.
        HistoryCurrentLogicalPage = 100,
        HistoryPagesEnd = 101,
        BootloaderKeyLength = 102,
        NvNumUsers = 103,
        FwCode = 104,
        Code = 105,
        ConfigVersion = 106,
        DOWNLOAD_MODE = 107,
        OPERATIONAL_MEMORY = 108,
        OPERATIONAL_MEMORY_FREE = 109,
        PHONE_NUMBER = 110,
        PRODUCTION_DATE = 111,
        OCS_W = 112,
        OCS_EX = 113,
        OCS_EX2 = 114,
        OCS_EX3 = 115,
        EFIFO_ARCHIVE_SIZE = 116,
        EFIFO_ARCHIVE_SIZE_EX = 117,
        EFIFO_ARCHIVE_START_INDEX = 118,
        EFIFO_ARCHIVE_START_INDEX_EX = 119,
        /// <summary>
        /// A cast from an unlisted number such as 20 or 121 still yields a DeviceInfo, but one
        /// without a name. Enum.IsDefined returns false for such a value.
        /// </summary>
        EFIFO_ARCHIVE_WRITE_INDEX = 120
    }
}
