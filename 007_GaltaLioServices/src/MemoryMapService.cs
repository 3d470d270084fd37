/*
 * Converts a device configuration between its byte image and a Config object, and reads or writes
 * single parameters in that object. The image is a fixed-length header, then one contiguous
 * section per parameter type with params stored at consecutive indexes, then a pool of
 * variable-length data blocks that Dta params point to by address. Serialize lays out the header
 * ranges and pool addresses from the Config's contents, writes the bytes, checks them with Verify
 * and stamps a CRC over everything after the first four bytes. Deserialize reads the header first,
 * slices each section using its ranges, loads pool blocks through the Dta addresses, then
 * optionally checks the CRC and forces the device type. The constructor builds a shared template
 * list of known params once, and Deserialize uses it to restore each param's Group.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using GaltaLio.Domain;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Exceptions;
using GaltaLio.Utils;
using GaltaLio.Utils.BinaryReadersWriters;
using NLog;

namespace GaltaLio.Services
{
    public class MemoryMapService : IMemoryMapService
    {
        /// <summary>
        /// Produces and parses the byte form of the header, params and pool entries; every
        /// image-level read and write here goes through it.
        /// </summary>
        private readonly IBinarySerializeService _serializeService;
        private readonly ICryptographyService _cryptographyService;
        /// <summary>
        /// Computes and checks the CRC32 that occupies the first IntSize bytes of the image.
        /// </summary>
        private readonly ICrcService _crcService;
        private readonly Logger _logger;
        /// <summary>
        /// Width of the CRC field at the start of the image; both CRC methods skip exactly this
        /// many bytes.
        /// </summary>
        private readonly int IntSize = 4;
        /// <summary>
        /// Base classes whose concrete subclasses are collected as known params; Verify also
        /// creates each one with index 0 to learn its type and byte length.
        /// </summary>
        private readonly Type[] _paramBaseTypes = { typeof(WordParam), typeof(DwordParam), typeof(DtaParam), typeof(ByteParam), typeof(StrParam), typeof(Str8Param), typeof(Str16Param), typeof(Str32Param), typeof(Str64Param), typeof(Str128Param), typeof(Str256Param) };
        private List<Type> _paramTypes = new List<Type>();
        /// <summary>
        /// Template instances of every known param, one per index for blocked-index types.
        /// DeserializeParams matches parsed params against these by Index to copy their Group.
        /// </summary>
        private List<Param> _configParamsBase = new List<Param>();
        
        public MemoryMapService(IBinarySerializeService serializeService, ICryptographyService cryptographyService, ICrcService crcService)
        {
            _serializeService = serializeService;
            _cryptographyService = cryptographyService;
            _crcService = crcService;
            _logger = LogManager.GetCurrentClassLogger();
            // Only the assembly that defines CpxDeviceType is scanned, so param classes defined
            // elsewhere are not picked up.
            var paramTypeAssembly = typeof(CpxDeviceType).Assembly.GetTypes();
            foreach (var type in _paramBaseTypes)
            {
                _paramTypes.AddRange(paramTypeAssembly.Where(t => t.IsSubclassOf(type) && !t.IsAbstract));
            }

            foreach (var paramType in _paramTypes)
            {
                // A blocked-index param is created with index 0 only to read its MemoryBlocks. The
                // block sizes are summed to get the index count, so blocks of 3 and 5 give
                // templates for indexes 0 to 7.
                if (paramType.GetInterfaces().Contains(typeof(IBlockedIndexesParam)))
                {
                    var param = Activator.CreateInstance(paramType, 0) as IBlockedIndexesParam;
                    var loopCount = param.MemoryBlocks.Sum(b => b.Size);
                    for (int i = 0; i < loopCount; i++)
                        _configParamsBase.Add((Activator.CreateInstance(paramType, i) as Param));
                }
                else
                    _configParamsBase.Add(Activator.CreateInstance(paramType) as Param);
            }
        }

        public Config Deserialize(byte[] configByteArray, bool checkCrc, DeviceType forceDeviceType = DeviceType.None)
        {
            // The header is parsed first because every section and the pool are located through
            // its ranges and addresses.
            var configHeader = _serializeService.Deserialize<ConfigHeader>(configByteArray, false);
            var memoryMap = new Config()
            {
                ConfigHeader = configHeader,
            };
            // Each type is parsed from its own section range. The matching templates are passed
            // along so parsed params inherit the Group of the template with the same Index.
            memoryMap.WordParams.Set(DeserializeParams<WordParam>(configHeader, configByteArray,
                _configParamsBase.OfType<WordParam>()));
            memoryMap.DwordParams.Set(DeserializeParams<DwordParam>(configHeader, configByteArray,
                _configParamsBase.OfType<DwordParam>()));
            memoryMap.DtaParams.Set(DeserializeParams<DtaParam>(configHeader, configByteArray,
                _configParamsBase.OfType<DtaParam>()));
            memoryMap.ByteParams.Set(DeserializeParams<ByteParam>(configHeader, configByteArray,
                _configParamsBase.OfType<ByteParam>()));
            memoryMap.StrParams.Set(DeserializeParams<StrParam>(configHeader, configByteArray,
                _configParamsBase.OfType<StrParam>()));
            memoryMap.Str8Params.Set(DeserializeParams<Str8Param>(configHeader, configByteArray,
                _configParamsBase.OfType<Str8Param>()));
            memoryMap.Str16Params.Set(DeserializeParams<Str16Param>(configHeader, configByteArray,
                _configParamsBase.OfType<Str16Param>()));
            memoryMap.Str32Params.Set(DeserializeParams<Str32Param>(configHeader, configByteArray,
                _configParamsBase.OfType<Str32Param>()));
            memoryMap.Str64Params.Set(DeserializeParams<Str64Param>(configHeader, configByteArray,
                _configParamsBase.OfType<Str64Param>()));
            memoryMap.Str128Params.Set(DeserializeParams<Str128Param>(configHeader, configByteArray,
                _configParamsBase.OfType<Str128Param>()));
            memoryMap.Str256Params.Set(DeserializeParams<Str256Param>(configHeader, configByteArray,
                _configParamsBase.OfType<Str256Param>()));

            memoryMap.ByteSize = configByteArray.Length;

            // Must run after DtaParams are filled, because pool blocks are found through each Dta
            // param's Address.
            DeserializeDtaPool(configByteArray, memoryMap);

            // The CRC is checked only after a full parse, so a malformed image can fail in parsing
            // before a CRC mismatch is reported. A mismatch throws WrongCrcException.
            if (checkCrc)
                CheckCrcValue(memoryMap.ConfigHeader, configByteArray);

            if (forceDeviceType != DeviceType.None)
                CheckDeviceType(forceDeviceType, memoryMap);

            return memoryMap;
        }

        /// <summary>
        /// Overwrites the Type word param when it differs from the requested device type, and logs
        /// both raw values; a matching value is left untouched.
        /// </summary>
        private void CheckDeviceType(DeviceType forceDeviceType, Config config)
        {
            var rawForceDeviceType = (ushort)forceDeviceType;
            var rawMemoryMapDeviceType = (ushort)config.GetParam(new WordParam(Device.ConstIndex.Type)).ObjectValue;
            if (rawMemoryMapDeviceType != rawForceDeviceType)
            {
                _logger.Info($"DeviceType in memory map ({rawMemoryMapDeviceType}) incorrect, changed to {rawForceDeviceType} ({forceDeviceType.ToString()})");
                var param = new WordParam(Device.ConstIndex.Type) { Value = rawForceDeviceType };
                config.SetParam(param);
            }
        }

        public byte[] Serialize(Config config, int memorySizeLimit = 0)
        {
            List<byte> result = new List<byte>();
            // These steps must stay in order. Pruning changes the Str32 MaxIndex, which the
            // header's section ranges depend on. The header fixes PoolAddressBegin and Dta
            // addresses before params are written, and the CRC must come last because it covers
            // all bytes after the first four.
            ShrinkSmsMessages(config);
            UpdateConfigHeader(config);
            result.AddRange(SerializeConfigHeader(config));
            result.AddRange(SerializeParams(config));
            result.AddRange(SerializePool(config));

            var configByteArray = result.ToArray();

            // A failed check is only logged; the image is still stamped with a CRC and returned.
            if (Verify(configByteArray, out var verifyMessage))
            {
                _logger.Info($"Configuration map ok");
            }
            else
            {
                _logger.Error($"Configuration map error ({verifyMessage})");
            }

            UpdateCrc(configByteArray);
            return configByteArray;
        }

        /// <summary>
        /// Takes the highest-indexed Str32 param. When that index is below 227, every Str32 param
        /// above index 200 is removed, which shrinks the Str32 section because its size follows
        /// MaxIndex + 1. Example: a highest index of 210 drops 201 through 210; a highest index of
        /// 230 removes nothing.
        /// </summary>
        private void ShrinkSmsMessages(Config config)
        {
            var lastNotEmptySms = config.Str32Params.OrderBy(e => e.Index).LastOrDefault();
            if (lastNotEmptySms != null && lastNotEmptySms.Index < 227)
            {
                foreach (var emptyParam in config.Str32Params.Where(e => e.Index > 200).ToList())
                {
                    config.Str32Params.Remove(emptyParam);
                    _logger.Info("Remove from memoryMap: " + emptyParam.ToDebugString());
                }
            }
        }

        /// <summary>
        /// Checks only structure, never values. It returns false with a message at the first
        /// problem: wrong range count, bad pool bounds, a range outside the params space or
        /// misaligned with the param size, a Dta pointer or pool block that does not fit, or
        /// overlapping ranges.
        /// </summary>
        public bool Verify(byte[] configByteArray, out string message)
        {
            var res = true;
            message = "";

            var memoryMap = _serializeService.Deserialize<ConfigHeader>(configByteArray, false);

            var ranges = memoryMap.SectionRanges as List<SectionRange>;
            var nParams = ranges.Count();
            // The header must hold exactly one range per ParamType value, because ranges are
            // indexed below by the enum's integer value.
            var nRanges = System.Enum.GetValues(typeof(ParamType)).Length;

            if (nParams != nRanges)
            {
                message = "Wrong number of parameters";
                return false;
            }

            // The pool must start at or after the header, end at or after its start, and lie
            // within the image.
            if (memoryMap.PoolAddressEnd < memoryMap.PoolAddressBegin ||
                memoryMap.PoolAddressBegin < ConfigHeader.ConstLength ||
                memoryMap.PoolAddressEnd < ConfigHeader.ConstLength ||
                memoryMap.PoolAddressBegin > configByteArray.Length ||
                memoryMap.PoolAddressEnd > configByteArray.Length)
            {
                message = "Bad pool parameters in header";
                return false;
            }

            foreach (var type in _paramBaseTypes)
            {
                var p = Activator.CreateInstance(type, 0) as Param;
                var paramType = p.Type;
                var paramSize = p.Length;
                var range = ranges[(int) paramType];
                var begin = range.Begin;
                var end = range.End;
                // Both 0..0 and -1..-1 mark an absent section and are skipped.
                if ((begin == 0 && end == 0) || (begin == -1 && end == -1))
                {
                    continue;
                }

                if (begin == end)
                {
                    continue;
                }

                if (begin > end)
                {
                    message = $"{paramType} params: negative range";
                    return false;
                }

                // Param sections must lie between the end of the header and the start of the pool.
                if (begin < ConfigHeader.ConstLength || begin > memoryMap.PoolAddressBegin)
                {
                    message = $"{paramType} params: range begin outside of params space";
                    return false;
                }

                if (end < ConfigHeader.ConstLength || end > memoryMap.PoolAddressBegin)
                {
                    message = $"{paramType} params: range end outside of params space";
                    return false;
                }

                // A section must hold a whole number of params, so a type 4 bytes long cannot span
                // 10 bytes.
                if ((end - begin) % (paramSize) > 0)
                {
                    message = $"{paramType} params: range not aligned with param size";
                    return false;
                }

                // Each Dta param holds an int pointer into the pool; 0 and -1 mean no block. Valid
                // pointers are collected so each block's size can be bounded by the next block's
                // start.
                if (paramType == ParamType.Dta)
                {
                    var nDtaParams = (end - begin) / paramSize;
                    var offsets = new int[nDtaParams + 1];
                    var n = 0;

                    for (var i = 0; i < nDtaParams; i++)
                    {
                        var offsetAddress = Functions.GetInt(configByteArray, begin + i * paramSize);

                        if (offsetAddress == 0 || offsetAddress == -1)
                        {
                            continue;
                        }

                        if (offsetAddress < memoryMap.PoolAddressBegin || offsetAddress >= memoryMap.PoolAddressEnd)
                        {
                            message = $"{paramType}{i}: address out of pool range";
                            return false;
                        }

                        offsets[n++] = offsetAddress;
                    }

                    // PoolAddressEnd is added as a sentinel so the last block is also bounded.
                    // Example: pointers 100 and 140 with a pool end of 200 give blocks of 40 and
                    // 60 bytes.
                    offsets[n] = (int)memoryMap.PoolAddressEnd;
                    Array.Sort(offsets, 0, n + 1);

                    for (var i = 0; i < n; i++)
                    {
                        // Each pool block starts with an 8-byte header: the allocated size as an
                        // int, then the used size. Both must fit within the block minus that
                        // header, and used must not exceed allocated. A 40-byte block allows at
                        // most 32 allocated bytes.
                        var sectionLength = offsets[i + 1] - offsets[i];
                        var allocatedSize = Functions.GetInt(configByteArray, offsets[i]);
                        var usedSize = Functions.GetInt(configByteArray, offsets[i] + 4);

                        if (usedSize > allocatedSize)
                        {
                            message = $"{paramType}{i}: used > allocated";
                            return false;
                        }

                        if (allocatedSize < 0 || allocatedSize > sectionLength - 8)
                        {
                            message = $"{paramType}{i}: allocatedSize out of param space";
                            return false;
                        }

                        if (usedSize < 0 || usedSize > sectionLength - 8)
                        {
                            message = $"{paramType}{i}: usedSize out of param space";
                            return false;
                        }
                    }
                }
            }

            // Each range is packed as begin in the high 32 bits and end in the low 32, so sorting
            // orders ranges by begin, then by end.
            ulong[] rangesI = new ulong[nParams];

            for (var i = 0; i < nParams; i++)
            {
                rangesI[i] = ((ulong)ranges[i].Begin << 32) + (ulong)ranges[i].End;
            }

            Array.Sort(rangesI);
            var cur = (uint)0;
            for (var i = 0; i < nParams; i++)
            {
                var begin = (uint)((rangesI[i] >> 32) & 0xFFFFFFFF);
                var end = (uint)(rangesI[i] & 0xFFFFFFFF);

                // After sorting, a range that starts before the previous range's end overlaps it.
                // Touching ranges, where begin equals the previous end, pass.
                if (i > 0 && begin < cur)
                {
                    message = "Param ranges overlap";
                    return false;
                }
                cur = end;
            }

            return res;
        }

        /// <summary>
        /// Creates a T from args, such as an index, then fills its value from config. If config
        /// lacks the param, the new instance keeps its default value.
        /// </summary>
        public T GetParam<T>(Config config, params object[] args) where T : Param
        {
            var temp = (T) Activator.CreateInstance(typeof(T), args);
            temp = (T) GetParam(config, temp);
            return temp;
        }
        
        /// <summary>
        /// Group params are filled item by item in place, and the group itself is returned. Other
        /// params get ObjectValue copied from config's matching param when one exists.
        /// </summary>
        private Param GetParam(Config config, Param param)
        {
            if (param is GroupParam groupParam)
            {
                foreach (var tempParam in groupParam.Items)
                {
                    GetParam(config, tempParam);
                }
            }
            else
            {
                var confParam = config.GetParam(param);
                if (confParam != null)
                {
                    param.ObjectValue = confParam.ObjectValue;
                }
            }

            return param;
        }

        /// <summary>
        /// A null config or param is ignored. Groups are flattened, so each item is stored as a
        /// separate param.
        /// </summary>
        public void SetParam(Config config, Param param)
        {
            if (config == null || param == null)
                return;

            if (param is GroupParam groupParam)
            {
                foreach (var tempParam in groupParam.Items)
                {
                    SetParam(config, tempParam);
                }
            }
            else
            {
                config.SetParam(param, true);
            }
        }
        
        /// <summary>
        /// Converts value to the CLR type the param stores. A bool counts as a number and becomes
        /// byte 1 or 0. Any type not accepted for the param's ParamType throws, including char,
        /// float and decimal for numeric params.
        /// </summary>
        private object ToParamType(Param param, object value)
        {
            object result = false;
            var t = value.GetType();
            var changed = false;
            var isNumber = (t == typeof(byte)) || (t == typeof(sbyte)) ||
                (t == typeof(ushort)) || (t == typeof(short)) ||
                (t == typeof(uint)) || (t == typeof(int)) ||
                (t == typeof(ulong)) || (t == typeof(long));
            if (t == typeof(bool))
            {
                value = ((bool) value) ? (byte) 1 : (byte) 0;
                isNumber = true;
            }

            switch (param.Type)
            {
                case ParamType.Byte:
                    changed = isNumber;
                    if (changed)
                    {
                        // Convert throws OverflowException when the number does not fit, so 300
                        // for a Byte param fails rather than wrapping.
                        result = Convert.ToByte(value);
                    }
                    break;
                case ParamType.Word:
                    changed = isNumber;
                    if (changed)
                    {
                        result = Convert.ToUInt16(value);
                    }
                    break;
                case ParamType.Dword:
                    changed = isNumber;
                    if (changed)
                    {
                        result = Convert.ToUInt32(value);
                    }
                    break;
                case ParamType.Str:
                case ParamType.Str8:
                case ParamType.Str16:
                case ParamType.Str32:
                case ParamType.Str64:
                case ParamType.Str128:
                case ParamType.Str256:
                    changed = t == typeof(string);
                    if (changed)
                    {
                        // The string is cut to fit one byte less than the param's Length, so a
                        // 32-byte param keeps at most 31 bytes of text.
                        result = Functions.ShortenStringToByteSize(value as string, param.Length - 1);
                    }
                    break;
                case ParamType.Dta:
                    changed = t == typeof(byte[]);
                    if (changed)
                    {
                        // Dta params accept only a byte array, stored as is.
                        result = value;
                    }
                    break;
            }

            if (!changed)
            {
                throw new Exception(
                    $"SetParam: cannot set {t} value to {param.Type.ToString()} Param ({param.GetType().Name})");
            }

            return result;
        }

        public void SetParam<T>(Config config, object value, params object[] args) where T : Param
        {
            if (config != null)
            {
                // The value is converted first, then stored through SetParam. Nothing happens when
                // config is null, so the type conversion is not checked either.
                var param = (T)Activator.CreateInstance(typeof(T), args);
                param.ObjectValue = ToParamType(param, value);
                SetParam(config, param);
            }
        }

        /// <summary>
        /// A T is created with 0 only to learn its Index, which is used as a position in DtaParams;
        /// ElementAt throws when that position is out of range. With no pool data the empty
        /// instance is returned, otherwise only UsedBytes of the data are parsed.
        /// </summary>
        public T GetDtaParam<T>(Config config, bool isLittleEndian = false) where T : DtaParamInPoolData
        {
            var temp = (T)Activator.CreateInstance(typeof(T), 0);
            var dtaParam = config.DtaParams.ElementAt(temp.Index);
            var dtaParamInPool = dtaParam?.GetValue();
            var rawData = dtaParamInPool?.Data;
            if (rawData == null || rawData.Length == 0)
            {
                return temp;
            }

            return _serializeService.Deserialize<T>(rawData, isLittleEndian, dtaParamInPool.UsedBytes);
        }

        public void SetDtaParam<T>(Config config, object value, params object[] args) where T : DtaParamInPoolData
        {
            // The serialized value becomes the whole pool block: allocated and used sizes both
            // equal its length. Its pool address is only recomputed at the next Serialize.
            var param = (T)Activator.CreateInstance(typeof(T), 0);
            param.Data = value;
            var dtaParam = config.DtaParams.ElementAt(param.Index);
            var rawData = _serializeService.Serialize(param, false);

            var dtaParamInPool = new DtaParamInPool()
            {
                Data = rawData,
                AllocatedBytes = rawData.Length,
                UsedBytes = rawData.Length,
            };

            dtaParam.SetValue(dtaParamInPool);
        }
        
        public void SetDtaParam(Config config, DtaParamInPoolData value, bool stringWithZero = true)
        {
            // Same as the generic form, but the target position comes from value.Index.
            // stringWithZero is passed straight to the serializer.
            var rawData = _serializeService.Serialize(value, false, stringWithZero);
            var dtaParamInPool = new DtaParamInPool()
            {
                Data = rawData,
                AllocatedBytes = rawData.Length,
                UsedBytes = rawData.Length,
            };

            config.DtaParams.ElementAt(value.Index).SetValue(dtaParamInPool);
        }

        private void CheckCrcValue(ConfigHeader configHeader, ICollection<byte> config)
        {
            // Only bytes from offset IntSize up to PoolAddressEnd are checked, so trailing bytes
            // beyond the pool do not affect the result.
            var poolDataForCheckCrc = config.Skip(IntSize).Take((int)configHeader.PoolAddressEnd - IntSize);

            if (!_crcService.CheckCrc32(poolDataForCheckCrc, configHeader.Crc32))
                throw new WrongCrcException();
        }

        /// <summary>
        /// Walks the type's section in steps of the param length. The running counter n is passed
        /// to the deserializer, so the k-th slot of a section is read as index k. Example: a 4-byte
        /// type over the range 64..76 yields three params at 64, 68 and 72.
        /// </summary>
        private IList<T> DeserializeParams<T>(ConfigHeader configHeader, ICollection<byte> config, IEnumerable<T> baseParams)
            where T : Param
        {
            var result = new List<T>();
            var temp = (T) Activator.CreateInstance(typeof(T), 0);
            var sectionRanges = configHeader.SectionRanges.ElementAt((int) temp.Type);
            var begin = sectionRanges.Begin;
            var end = sectionRanges.End;
            for (int index = begin, n = 0; index < end; index += temp.Length, n++)
            {
                // The tail of the image is copied from the slot start for each param; the
                // deserializer reads only what one param needs.
                var param = _serializeService.Deserialize<T>(config.Skip(index).ToArray(), false, n);
                var fit = baseParams.Where(p => p.Index == param.Index);
                if (fit.Any())
                {
                    param.Group = fit.First().Group;
                }

                result.Add(param);
            }

            return result;
        }

        /// <summary>
        /// A Dta address of 0 means no block. An address before the pool, or too close to the image
        /// end to hold a block header, is reset to 0 and its block is not loaded. Blocks are read
        /// in big-endian order into the object returned by GetValue.
        /// </summary>
        private void DeserializeDtaPool(byte[] configByteArray, Config config)
        {
            foreach (var dtaParam in config.DtaParams)
            {
                if (dtaParam.Address == 0)
                    continue;

                if (dtaParam.Address < config.ConfigHeader.PoolAddressBegin || dtaParam.Address >= (configByteArray.Length - DtaParamInPool.HeaderSize))
                {
                    dtaParam.Address = 0;
                    continue;
                }

                using (var ms = new MemoryStream(configByteArray.Skip(dtaParam.Address).ToArray()))
                {
                    using (var reader = new BinaryReaderBigEndian(ms))
                    {
                        dtaParam.GetValue().Deserialize(reader);
                    }
                }
            }
        }

        /// <summary>
        /// Rebuilds the header from the current params. The pool begins where the Dta section ends,
        /// and the pool end is known only after every Dta param has been assigned an address.
        /// </summary>
        private void UpdateConfigHeader(Config config)
        {
            var sectionRanges = CreateSectionRanges(config);

            config.ConfigHeader = new ConfigHeader()
            {
                Crc32 = 0,
                Version = 0,
                PoolAddressBegin = (uint)(sectionRanges[(int) ParamType.Dta].End),
                Reserved = 0,
                SectionRanges = sectionRanges
            };

            var poolAddressEnd = UpdateDtaParams(config);
            config.ConfigHeader.PoolAddressEnd = poolAddressEnd;
        }

        /// <summary>
        /// Lays the pool blocks end to end in DtaParams order. Each block takes its allocated bytes
        /// plus the 8-byte size header, so with a pool start of 300 and 16 allocated bytes the next
        /// block starts at 324. The final offset becomes PoolAddressEnd.
        /// </summary>
        private uint UpdateDtaParams(Config config)
        {
            var offsetAddress = (int)config.ConfigHeader.PoolAddressBegin;
            foreach (var dtaParam in config.DtaParams)
            {
                dtaParam.Address = offsetAddress;
                var dtaParamInPool = dtaParam.GetValue();
                offsetAddress += dtaParamInPool.AllocatedBytes + 8;
            }

            return (uint)offsetAddress;
        }

        /// <summary>
        /// Sections follow each other in enum order from the end of the header. Each is sized for
        /// MaxIndex + 1 params, counting gaps, because SerializeParams fills gaps with empty
        /// params. An empty collection gives a zero-length range at the current offset.
        /// </summary>
        private List<SectionRange> CreateSectionRanges(Config config)
        {
            var result = new List<SectionRange>();
            var rangeBegin = ConfigHeader.ConstLength;
            foreach (ParamType paramType in System.Enum.GetValues(typeof(ParamType)))
            {
                var tempParam = Param.GetEmpty(paramType, 0);
                var paramCollection = config.GetParams(paramType);
                result.Add(new SectionRange()
                {
                    Begin = rangeBegin,
                    End = rangeBegin + tempParam.Length * (paramCollection.Empty ? 0 : paramCollection.MaxIndex + 1)
                });
                rangeBegin = result.Last().End;
            }
            return result;
        }

        private byte[] SerializeConfigHeader(Config config)
        {
            // The header is padded with MemoryEmptyValue up to ConstLength. A header that
            // serializes to more than ConstLength bytes makes the repeat count negative, and
            // Enumerable.Repeat then throws.
            var serialized = new List<byte>(_serializeService.Serialize(config.ConfigHeader, false));
            serialized.AddRange(Enumerable.Repeat(MemoryMap.MemoryEmptyValue, ConfigHeader.ConstLength - serialized.Count));
            return serialized.ToArray();
        }

        private byte[] SerializeParams(Config config)
        {
            List<byte> serialized = new List<byte>();
            foreach (ParamType paramType in System.Enum.GetValues(typeof(ParamType)))
            {
                int lastSerialized = -1;
                // Params are written in ascending index, with empty params for missing indexes, so
                // each param lands at section start plus index times length. Indexes 0 and 3
                // produce slot 0, two empty slots, then slot 3.
                foreach (var param in config.GetParams(paramType).Params.OrderBy(e => e.Index))
                {
                    for (int i = lastSerialized + 1; i < param.Index; i++)
                    {
                        var emptyParam = Param.GetEmpty(paramType, i);
                        serialized.AddRange(_serializeService.Serialize(emptyParam, false));
                    }
                    serialized.AddRange(_serializeService.Serialize(param, false));
                    lastSerialized = param.Index;
                }
            }

            return serialized.ToArray();
        }

        /// <summary>
        /// Blocks must be written in the same DtaParams order UpdateDtaParams used, or the stored
        /// addresses will not match where the blocks actually are.
        /// </summary>
        private byte[] SerializePool(Config config)
        {
            List<byte> serialized = new List<byte>();
            foreach (var dtaParam in config.DtaParams)
            {
                serialized.AddRange(_serializeService.Serialize(dtaParam.GetValue(), false));
            }

            return serialized.ToArray();
        }

        private void UpdateCrc(byte[] result)
        {
            // The CRC covers every byte after the first four, to the end of the array.
            // BitConverter gives host byte order, and reversing it on a little-endian host stores
            // the CRC most significant byte first at offset 0.
            var crcBytes = BitConverter.GetBytes(_crcService.GetCrc32(result.Skip(IntSize))).Reverse().ToArray();
            Functions.ReplaceArrayContent(result, crcBytes, 0);
        }
    }
}
