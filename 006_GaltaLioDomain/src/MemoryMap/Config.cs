/*
 * Holds one device configuration as eleven typed parameter collections, and routes every lookup
 * through GetParams(ParamType), which maps a parameter type to its collection. GetParam and
 * SetParam find a parameter by its Type and Index. Merge feeds another config's parameters through
 * SetParam, and Equals compares the collections type by type. The ParamGroup overload of GetParams
 * gathers one group's parameters across all types, and ParamsGroupMatches compares two such lists.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Utils;
using NLog;

namespace GaltaLio.Domain.MemoryMap
{
    public class Config
    {
        public ConfigHeader ConfigHeader { get; set; }

        /// <summary>
        /// Reads word parameter 1 and unboxes its ObjectValue as ushort before converting it to
        /// DeviceType, and the unbox succeeds only when the stored object is exactly a ushort. A
        /// missing parameter, a null value or a different boxed type throws into the empty catch,
        /// so the result falls back to DeviceType.None instead of propagating.
        /// </summary>
        public DeviceType DeviceType
        {
            get
            {
                DeviceType ret = DeviceType.None;

                try
                {
                    ret = (DeviceType)(ushort)GetParam(new WordParam(1)).ObjectValue;
                }
                catch
                {
                }

                return ret;
            }
        }

        public ParamCollection<ByteParam> ByteParams { get; set; }
        public ParamCollection<WordParam> WordParams { get; set; }
        public ParamCollection<DwordParam> DwordParams { get; set; }
        public ParamCollection<Str8Param> Str8Params { get; set; }
        public ParamCollection<Str16Param> Str16Params { get; set; }
        public ParamCollection<Str32Param> Str32Params { get; set; }
        public ParamCollection<Str64Param> Str64Params { get; set; }
        public ParamCollection<Str128Param> Str128Params { get; set; }
        public ParamCollection<Str256Param> Str256Params { get; set; }
        public ParamCollection<DtaParam> DtaParams { get; set; }
        public ParamCollection<StrParam> StrParams { get; set; }

        public int ByteSize { get; set; }

        /// <summary>
        /// Every collection starts empty rather than null, so GetParams returns a usable collection
        /// for each mapped type and Merge and Equals can iterate straight away.
        /// </summary>
        public Config()
        {
            ByteParams = new ParamCollection<ByteParam>();
            WordParams = new ParamCollection<WordParam>();
            DwordParams = new ParamCollection<DwordParam>();
            Str8Params = new ParamCollection<Str8Param>();
            Str16Params = new ParamCollection<Str16Param>();
            Str32Params = new ParamCollection<Str32Param>();
            Str64Params = new ParamCollection<Str64Param>();
            Str128Params = new ParamCollection<Str128Param>();
            Str256Params = new ParamCollection<Str256Param>();
            DtaParams = new ParamCollection<DtaParam>();
            StrParams = new ParamCollection<StrParam>();
        }

        /// <summary>
        /// Возвращает коллекцию параметров по типу коллекции
        /// </summary>
        /// <param name="type">Тип коллекции параметров</param>
        /// <returns></returns>
        public ParamCollection GetParams(ParamType type)
        {
            // Stays null for any ParamType without a case below. GetParam and Equals dereference
            // the result directly, so each new ParamType value needs its own case here.
            ParamCollection ret = null;

            switch (type)
            {
                case ParamType.Byte:
                    ret = (ByteParams);
                    break;
                case ParamType.Word:
                    ret = WordParams;
                    break;
                case ParamType.Dword:
                    ret = DwordParams;
                    break;
                case ParamType.Str8:
                    ret = (Str8Params);
                    break;
                case ParamType.Str16:
                    ret = (Str16Params);
                    break;
                case ParamType.Str32:
                    ret = (Str32Params);
                    break;
                case ParamType.Str64:
                    ret = (Str64Params);
                    break;
                case ParamType.Str128:
                    ret = (Str128Params);
                    break;
                case ParamType.Str256:
                    ret = (Str256Params);
                    break;
                case ParamType.Dta:
                    ret = (DtaParams);
                    break;
                case ParamType.Str:
                    ret = (StrParams);
                    break;
                default:
                    break;
            }

            return ret;
        }

        /// <summary>
        /// Возвращает параметр из коллекции по адресу
        /// </summary>
        /// <param name="param"></param>
        /// <returns>Если параметр не найден, null</returns>
        public Param GetParam(Param param)
        {
            // The argument only serves as a key: its Type picks the collection and its Index is
            // passed to Get, so a fresh instance such as new WordParam(1) can look up the stored
            // entry.
            return GetParams(param.Type).Get(param.Index);
        }

        /// <summary>
        /// Upserts by Type and Index. An unseen parameter is added as given, group included,
        /// whatever updateGroup says. An existing one takes the new value and, only when
        /// updateGroup is true, the new group. Example: with Word[5]=10 in group A,
        /// SetParam(Word[5]=20 in group B, false) leaves Word[5]=20 still in group A.
        /// </summary>
        public void SetParam(Param param, bool updateGroup = true)
        {
            var set = GetParams(param.Type);
            var p = GetParam(param);

            if (p == null)
            {
                set.Add(param);
                return;
            }

            // A null incoming value never overwrites: the existing value and group both stay as
            // they were, even with updateGroup true.
            if (param.ObjectValue == null)
                return;

            p.ObjectValue = param.ObjectValue;

            if (updateGroup)
                p.Group = param.Group;
        }

        /// <summary>
        /// Pushes each source parameter into this config through SetParam, in the order Byte, Word,
        /// Dword, the fixed-length strings from 8 to 256, Dta, then Str. Parameters held only here
        /// are untouched. Ones held only in configSrc are added even with a null value. Source
        /// nulls never overwrite existing values.
        /// </summary>
        public void Merge(Config configSrc, bool updateGroup = true)
        {
            foreach (var param in configSrc.ByteParams)
            {
                SetParam(configSrc.GetParam(param), updateGroup);
            }

            foreach (var param in configSrc.WordParams)
            {
                // Because of this skip, the merged config's DeviceType is whatever this config
                // already holds, including None when its word 1 is missing.
                if (param.Index == 1) //device_type is not changeable
                    continue;

                SetParam(configSrc.GetParam(param), updateGroup);
            }


            foreach (var param in configSrc.DwordParams)
            {
                SetParam(configSrc.GetParam(param), updateGroup);
            }


            foreach (var param in configSrc.Str8Params)
            {
                SetParam(configSrc.GetParam(param), updateGroup);
            }


            foreach (var param in configSrc.Str16Params)
            {
                SetParam(configSrc.GetParam(param), updateGroup);
            }


            foreach (var param in configSrc.Str32Params)
            {
                SetParam(configSrc.GetParam(param), updateGroup);
            }


            foreach (var param in configSrc.Str64Params)
            {
                SetParam(configSrc.GetParam(param), updateGroup);
            }


            foreach (var param in configSrc.Str128Params)
            {
                SetParam(configSrc.GetParam(param), updateGroup);
            }


            foreach (var param in configSrc.Str256Params)
            {
                SetParam(configSrc.GetParam(param), updateGroup);
            }


            foreach (var param in configSrc.DtaParams)
            {
                SetParam(configSrc.GetParam(param), updateGroup);
            }


            foreach (var param in configSrc.StrParams)
            {
                SetParam(configSrc.GetParam(param), updateGroup);
            }
        }

        /// <summary>
        /// Walks every ParamType value and first requires equal collection sizes. It then compares
        /// the entries from Get(0) to Get(Count - 1) pairwise with ObjectValue.Equals. Only values
        /// are compared, so configs differing only in Group are equal. The first mismatch is logged
        /// as an NLog warning and ends the comparison with false.
        /// </summary>
        public override bool Equals(object obj)
        {
            Logger _logger = LogManager.GetCurrentClassLogger();

            Config second = obj as Config;
            if (second == null)
                return false;

            foreach (ParamType paramType in Enum.GetValues(typeof(ParamType)).Cast<ParamType>())
            {
                ParamCollection firstParamList = GetParams(paramType);
                ParamCollection secondParamList = second.GetParams(paramType);

                if (firstParamList.Count != secondParamList.Count)
                {
                    _logger.Warn($"Different {paramType} ParamSet.Count: First: {firstParamList.Count} != Second: {secondParamList.Count}");
                    return false;
                }

                for (int i = 0; i < secondParamList.Count; i++)
                {
                    Param firstParam = firstParamList.Get(i);
                    Param secondParam = secondParamList.Get(i);

                    if (firstParam.ObjectValue.Equals(secondParam.ObjectValue) == false)
                    {
                        _logger.Warn($"Differences: {firstParam.Type}[{firstParam.Index}] {firstParam.ObjectValue}, {secondParam.Type}[{secondParam.Index}] {secondParam.ObjectValue}");
                        return false;
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Gathers paramGroup's parameters from both configs and reports a match only when
        /// Functions.DifferenceWith yields no element. A null second config, or any exception while
        /// collecting or comparing, gives false instead of propagating.
        /// </summary>
        public bool ParamsGroupMatches(Config secondConfig, ParamGroup paramGroup)
        {
            if (secondConfig == null)
                return false;

            try
            {
                var firstConfigParams = GetParams(paramGroup);
                var secondConfigParams = secondConfig.GetParams(paramGroup);

                if (Functions.DifferenceWith(firstConfigParams, secondConfigParams).Any())
                    return false;
            }
            catch
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Concatenates, in ParamType enumeration order, every parameter whose Group equals
        /// paramGroup; an empty list means none carries that group.
        /// </summary>
        public List<Param> GetParams(ParamGroup paramGroup)
        {
            List<Param> ret = new List<Param>();

            foreach (ParamType paramType in Enum.GetValues(typeof(ParamType)).Cast<ParamType>())
            {
                ParamCollection paramList = GetParams(paramType);
                ret.AddRange(paramList.Params.Where(p => p.Group == paramGroup));
            }

            return ret;
        }
    }
}
