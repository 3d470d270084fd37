/*
 * Holds one typed section of a text record: a SectionType plus a list of boxed values, and
 * converts between that and its text form. The string constructor feeds DeserializeFrom, which
 * reads an optional leading number and ':', then a type character, and hands the rest to
 * ParseSingleValues to fill Values. Serialize goes the other way and writes a type-specific prefix
 * followed by the values. Equality compares the serialized text, so it depends on Serialize
 * handling the type. The static helpers look up one value by section type and position within a
 * collection of parsed sections.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SectionValue : ICloneable, IEquatable<SectionValue>
    {
        /// <summary>
        /// Text last passed to DeserializeFrom or the string constructor; the typed constructor
        /// leaves it empty, and Serialize never reads it, so it can differ from Serialized.
        /// </summary>
        public string RawData { get; private set; } = String.Empty;
        public SectionType Type { get; private set; }
        /// <summary>
        /// Values are kept in parse order; when DeserializeFrom found a leading id, that id is
        /// appended after the parsed values, so a section whose values parse to [5] with id 3 ends
        /// as [5, 3].
        /// </summary>
        public IList<object> Values { get; private set; }
        /// <summary>
        /// Recomputed by Serialize on every read; nothing is cached.
        /// </summary>
        public string Serialized => this.Serialize();

        public override string ToString()
        {
            // The enum name comes before the values joined by ';', e.g. LineIn with [3, 7] gives
            // 'LineIn: 3;7'.
            string type = $"{this.Type}: ";
            string data = string.Join(";", this.Values);
            return type + data;
        }
        public override bool Equals(object obj)
        {
            return Equals(obj as SectionValue);
        }
        /// <summary>
        /// Two sections are equal when their types match and they serialize to the same text.
        /// RawData is ignored, and values boxed differently but printing alike compare equal, e.g.
        /// Number with int 5 and Number with string "5" both give 'a5'. Types that serialize to an
        /// empty string compare equal to any section of the same type.
        /// </summary>
        public bool Equals(SectionValue other)
        {
            return other != null &&
                   this.Type == other.Type &&
                   this.Serialized == other.Serialized;
        }
        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
        /// <summary>
        /// Selects the sections of sectionType, takes the one at zero-based sectionIndex among
        /// them, and unboxes its Values[valueId] to T. Because this is an unbox, T must be the
        /// exact stored type, so an int value read as uint throws InvalidCastException. Any
        /// failure, including a missing section or value index, is logged with every section's
        /// ToString joined by '||' and then rethrown.
        /// </summary>
        public static T GetValueOfType<T>(ICollection<SectionValue> sections, SectionType sectionType, int valueId = 0, int sectionIndex = 0)
        where T : IConvertible
        {
            try
            {
                return (T)sections
                   .Where(s => s.Type == sectionType)
                   .ElementAt(sectionIndex).Values[valueId];
            }
            catch (Exception e)
            {
                string dataString = string.Join("||", sections.Select(s => s.ToString()));
                NLog.LogManager.GetCurrentClassLogger().Error($"Cannot get section {sectionType} from data [{dataString}]\r\n{e}");
                // A bare throw rethrows the original exception with its stack trace, so callers
                // see the same exception after logging.
                throw;
            }
        }

        /// <summary>
        /// Returns defaultValue only when fewer than sectionIndex + 1 sections of searchType exist,
        /// e.g. two Number sections with sectionIndex 2 give the default. A section that exists but
        /// has too few values, or a value of the wrong type, still reaches GetValueOfType and
        /// throws.
        /// </summary>
        public static T GetValueIfAny<T>(ICollection<SectionValue> sections, SectionType searchType, T defaultValue = default, int valueId = 0, int sectionIndex = 0)
          where T : IConvertible
        {
            return sections.Count(s => s.Type == searchType) >= (sectionIndex + 1)
            ? GetValueOfType<T>(sections, searchType, valueId, sectionIndex)
            : defaultValue;
        }
        /// <summary>
        /// Builds the text form from Type and at most the first three values; cases that need no
        /// value ignore Values, and any type not listed, including Unknown, yields an empty string.
        /// </summary>
        public string Serialize()
        {
            char c = '\"';
            // Missing values fall back to an empty string, so a Number with no values serializes
            // as just 'a'.
            object v0 = this.Values.Count() > 0 ? this.Values[0] : string.Empty;
            object v1 = this.Values.Count() > 1 ? this.Values[1] : string.Empty;
            object v2 = this.Values.Count() > 2 ? this.Values[2] : string.Empty;

            switch (this.Type)
            {
                case SectionType.EndOfData:
                    return $"0";

                case SectionType.Active:
                    return $"e";
                case SectionType.Inactive:
                    return $"d";
                case SectionType.SerialNumber:
                    // This case indexes Values[0] directly instead of using v0, so SerialNumber
                    // needs at least one value or it throws.
                    return $"N{this.Values[0]}";

                case SectionType.Name:
                    // Backslash and double quote are escaped before the text is wrapped in quotes,
                    // and ParseSingleValues undoes this with the same character set; the wired and
                    // wireless cases differ only in their prefix letter.
                    var escapedStr = Utils.Functions.GetEscapedString(v0.ToString(), new char[] { '\\', '\"' });
                    return $"n{c}{escapedStr}{c}";
                case SectionType.NameOutputWired:
                    var escapedStrOutWired = Utils.Functions.GetEscapedString(v0.ToString(), new char[] { '\\', '\"' });
                    return $"Z{c}{escapedStrOutWired}{c}";
                case SectionType.NameOutputWireless:
                    var escapedStrOutWireless = Utils.Functions.GetEscapedString(v0.ToString(), new char[] { '\\', '\"' });
                    return $"X{c}{escapedStrOutWireless}{c}";

                case SectionType.Number:
                    return $"a{v0}";
                case SectionType.LineIn:
                    return $"i{v0}z{v1}";
                case SectionType.LineOut:
                    return $"o{v0}z{v1}";
                case SectionType.SyncNumber:
                    return $"s{v0}";
                case SectionType.RadioNumber:
                    return $"r{v0}";                                  
                case SectionType.UserNumber:
                    return $"u{v0}";                                  
                case SectionType.Partitions:
                    return $"p{v0}";                                  
                case SectionType.RemoteFunction:
                    return $"b{v0}f{v1}";                                               
                case SectionType.RemoteFunctionsMasked:
                    return $"F{v0}";                                               
                case SectionType.SignalLED:
                    return $"g{v0}";


                case SectionType.VeryFrequentAlarms:
                    return $"f{v0}";


                // Serial sections write the bare value with no prefix letter.
                case SectionType.InputWired_Serial:
                    return $"{v0}";
                case SectionType.OutputWired_Serial:
                    return $"{v0}";

                case SectionType.Z_WAVE_Serial:
                    return $"{v0}";


                case SectionType.Z_Wave_Data_Type:
                    return $"T{v0}";
                case SectionType.Z_Wave_Data_Id:
                    return $"D{v0}";
                case SectionType.Z_Wave_Data_Manufacturer:
                    return $"M{v0}";
                case SectionType.Z_Wave_Data_Rule:
                    return $"R{v0}";


                case SectionType.Z_WAVE_Class:
                    return $"C{v0}";
                case SectionType.Z_WAVE_BasicState:
                    return $"B{v0}";
                case SectionType.Z_WAVE_DimmerLevel:
                    // The 't' part is dropped only when v1 is an empty string, which is the
                    // fallback for a missing second value: [50] gives 'L50', [50, 3] gives
                    // 'L50t3'.
                    return $"{(!(v1 is string) || !string.IsNullOrEmpty((string)v1) ? $"L{v0}t{v1}" : $"L{v0}")}";
                case SectionType.Z_WAVE_AlarmState:
                    return $"A{v0}";
                case SectionType.Z_WAVE_TemperatureCurrent:
                    // v0 is unboxed to double, so it must be stored as a double, as
                    // ParseSingleValues does; formatting uses Constants.FormatProviderWithDot
                    // rather than the current culture.
                    var flText = ((double)v0).ToString(GaltaLio.Utils.Constants.FormatProviderWithDot);
                    return $"H" + flText;
                case SectionType.Z_WAVE_TemperatureSet:
                    var flText2 = ((double)v0).ToString(GaltaLio.Utils.Constants.FormatProviderWithDot);
                    return $"P" + flText2;
                case SectionType.Z_WAVE_AdvancedParameter:
                    // All three values are written, e.g. [12, 2, 300] gives 'c12l2v300', the shape
                    // ParseSingleValues reads back using its 'l' and 'v' separators.
                    return $"c{v0}l{v1}v{v2}";
                case SectionType.Z_WAVE_PowerLevel:
                    return $"J{v0}";
                case SectionType.InputData_Delay:
                    // Input and output sub-sections write a letter, '1' and a sub-type letter
                    // before the value, e.g. Delay 30 gives 'I1d30'.
                    return $"I1d{v0}";
                case SectionType.InputData_InterlockingDisruptions:
                    return $"I1i{v0}";
                case SectionType.InputData_Mode:
                    return $"I1m{v0}";
                case SectionType.InputData_Options:
                    return $"I1o{v0}";
                case SectionType.InputData_ResponseType:
                    return $"I1r{v0}";
                case SectionType.InputData_Sensitivity:
                    return $"I1s{v0}";
                case SectionType.OutputData_Duration:
                    return $"O1d{v0}";
                case SectionType.OutputData_Options:
                    return $"O1o{v0}";
                case SectionType.OutputData_Type:
                    return $"O1t{v0}";
                case SectionType.OutputData_EmergencyButtons:
                    return $"O1e{v0}";

                case SectionType.Unknown:
                default:
                    return string.Empty;
            }
        }

        /// <summary>
        /// Parses text into Type and Values in one left-to-right pass driven by flags. It reads an
        /// optional integer id, which must be followed by exactly one ':', then one type character,
        /// then passes the remainder to ParseSingleValues once. Text with no leading number skips
        /// the ':' check and reads the type from index 0. An id of 0 sets EndOfData and stops at
        /// once. Empty input leaves Values empty and Type unchanged.
        /// </summary>
        public void DeserializeFrom(string data)
        {
            this.RawData = data;
            // Values is cleared first so that reparsing an existing instance does not mix old
            // values with new ones; this needs Values to exist already, which the string
            // constructor ensures.
            this.Values.Clear();

            bool searchingForIDComplete = false;
            bool foundIDSign = false;
            bool typeDetected = false;
            bool dataEnded = false;
            bool firstWhitespaceFound = false;

            int sectionId = -1;

            for (int i = 0; i < data.Length; i++)
            {
                if (dataEnded)
                    break;

                var c = data[i];

                if (!foundIDSign)
                {
                    try
                    {
                        int posCorrection;
                        sectionId = Utils.Functions.GetFirstNumberInt(data, out posCorrection, false, false);
                        i += posCorrection;
                        searchingForIDComplete = true;
                        if (sectionId == 0)
                        {
                            this.Type = SectionType.EndOfData;
                            dataEnded = true;
                        }
                    }
                    catch (FormatException) {
                        // With no leading number, stepping i back makes the loop's increment
                        // revisit this same character, which is then read as the type, because the
                        // ':' check runs only after an id was found.
                        i--;
                    };

                    foundIDSign = true;
                    continue;
                }

                // This runs once, on the first character after the id. That character must not
                // itself be ':' and must directly follow a ':', so both a doubled colon and a
                // missing colon throw FormatException.
                if (searchingForIDComplete && !firstWhitespaceFound)
                {
                    if (c == ':')
                        throw new FormatException($"Unexpected ':' character in section.");
                    else if (data[i-1] != ':')
                        throw new FormatException($"One ':' character is expected after id number.");
           
                    firstWhitespaceFound = true;
                    // Stepping back makes the next pass reread this same character as the type
                    // character.
                    i--;
                    continue;
                }


                if (!typeDetected)
                {
                    this.Type = SnapEnumParser.CharAsSectionType(c);
                    typeDetected = true;
                    // An Unknown type does not consume its character: i is stepped back so that
                    // the character starts the remainder, which ParseSingleValues stores as one
                    // raw string.
                    if (this.Type == SectionType.Unknown) i--;
                    continue;
                }

                // Everything after the type character is parsed in one call and the loop ends. If
                // the text ends right after the type character, this point is never reached and
                // only the id is added.
                var valuesData = data.Substring(i);
                ParseSingleValues(valuesData);
                dataEnded = true;
            }

            // The id is added after the loop, so it follows any parsed values; for EndOfData it is
            // the only value, 0.
            if (searchingForIDComplete)
                this.Values.Add(sectionId);
        }

        /// <summary>
        /// Reads the values for the current Type from the text after the type character and appends
        /// them to Values. The out correction of the Utils.Functions number readers is used as the
        /// index just past the number read, so separators such as 'z', 'f', 'l' and 'v' are checked
        /// at that index. Text after the last expected value is ignored. Z_Wave_Data, InputData and
        /// OutputData replace Type with a sub-type and recurse.
        /// </summary>
        private void ParseSingleValues(string valuesData)
        {
            switch (this.Type)
            {
                case SectionType.Name:
               
                case SectionType.NameOutputWireless:
                case SectionType.NameOutputWired:
                    // The name is taken from between the first and last double quote. The length
                    // indexB - 1 equals the inner length when the opening quote is at index 0,
                    // e.g. '"ab"' gives indexA 0, indexB 3 and Substring(1, 2) = 'ab'.
                    int indexA = valuesData.IndexOf('\"');
                    int indexB = valuesData.LastIndexOf('\"');
                    string result = Utils.Functions.GetUnEscapedString(valuesData.Substring(indexA + 1, indexB - 1), new char[] { '\\', '\"' });
                    this.Values.Add(result);
                    break;

                case SectionType.SerialNumber:

                case SectionType.Partitions:

                case SectionType.Z_Wave_Data_Type:
                case SectionType.Z_Wave_Data_Id:
                case SectionType.Z_Wave_Data_Manufacturer:
                case SectionType.Z_Wave_Data_Rule:
                    int value = Utils.Functions.GetFirstNumberInt(valuesData, out int correction, true, false);
                    this.Values.Add(value);
                    break;
                case SectionType.LineIn:
                case SectionType.LineOut:
                    value = Utils.Functions.GetFirstNumberInt(valuesData, out correction, false, false);
                    // A LineIn or LineOut value is two integers joined by 'z', e.g. '3z7' gives
                    // [3, 7]; any other character after the first number throws FormatException.
                    if (valuesData[correction] != 'z') throw new FormatException($"In section {nameof(SectionType.LineIn)}/{nameof(SectionType.LineOut)}, 'z' character is expected after first value.");
                    valuesData = valuesData.Substring(correction + 1);
                    int value2 = Utils.Functions.GetFirstNumberInt(valuesData, out correction, false, false);
                    this.Values.Add(value);
                    this.Values.Add(value2);
                    break;
                case SectionType.Z_WAVE_DimmerLevel:

                    value = Utils.Functions.GetFirstNumberInt(valuesData, out correction, false, false);
                    this.Values.Add(value);
                    // The 't' part is optional and guarded by the length check, so '50' stops
                    // after one value and '50t3' adds a second, matching the two forms Serialize
                    // writes.
                    if (valuesData.Length > correction && valuesData[correction] == 't')
                    {
                        valuesData = valuesData.Substring(correction + 1);
                        int value2_1 = Utils.Functions.GetFirstNumberInt(valuesData, out correction, false, false);
                        this.Values.Add(value2_1);
                    }
                    break;

                case SectionType.Number:
                case SectionType.RadioNumber:
                case SectionType.SyncNumber:
                case SectionType.UserNumber:
                case SectionType.Z_WAVE_BasicState:
                case SectionType.Z_WAVE_AlarmState:
                case SectionType.Z_WAVE_PowerLevel:
                    value = Utils.Functions.GetFirstNumberInt(valuesData, out correction, false, false);
                    this.Values.Add(value);
                    break;

                case SectionType.OutputData_Type:
                case SectionType.OutputData_EmergencyButtons:
                case SectionType.InputData_Delay:
                case SectionType.InputData_Sensitivity:
                case SectionType.InputData_Mode:
                case SectionType.InputData_ResponseType:
                case SectionType.InputData_InterlockingDisruptions:
                    value = Utils.Functions.GetFirstNumberInt(valuesData, out correction, false, false);
                    this.Values.Add(value);
                    break;

                case SectionType.RemoteFunctionsMasked:
                case SectionType.OutputData_Duration:
                case SectionType.OutputData_Options:
                case SectionType.InputData_Options:
                    // These types are read as unsigned and stored as uint, so GetValueOfType
                    // callers must ask for uint, not int.
                    uint valueUInt = Utils.Functions.GetFirstNumberUnsignedInt(valuesData, out correction, false);
                    this.Values.Add(valueUInt);
                    break;
                case SectionType.Z_WAVE_Class:
                    // The first character is stored as a char, not a number; the remainder passed
                    // here is never empty.
                    this.Values.Add(valuesData[0]);
                    break;
                case SectionType.RemoteFunction:
                    value = Utils.Functions.GetFirstNumberInt(valuesData, out correction, false, false);
                    if (valuesData[correction] != 'f') throw new FormatException($"In section remote, 'f' character is expected after first value.");
                    valuesData = valuesData.Substring(correction + 1);
                    value2 = Utils.Functions.GetFirstNumberInt(valuesData, out correction, false, false);
                    this.Values.Add(value);
                    this.Values.Add(value2);
                    break;
                case SectionType.SignalLED:
                case SectionType.VeryFrequentAlarms:
                    value = Utils.Functions.GetFirstNumberInt(valuesData, out correction, false, false);
                    // Only 0 or 1 is accepted; any other number throws FormatException.
                    if (value == 0 || value == 1)
                        this.Values.Add(value);
                    else
                        throw new FormatException($"Only values [0-1] are expected.");
                    break;
                case SectionType.Z_WAVE_TemperatureCurrent:
                case SectionType.Z_WAVE_TemperatureSet:
                    double valueDouble = Utils.Functions.GetFirstNumberDouble(valuesData, out correction, false);
                    this.Values.Add(valueDouble);
                    break;
                case SectionType.Z_Wave_Data:
                    // At least three characters are needed: index 0 is skipped, index 1 names the
                    // sub-type, and the value text starts at index 2, e.g. remainder '1d30' gives
                    // sub-type character 'd' and value text '30'. The mapped sub-type must have
                    // the 'Z_Wave_Data_' name prefix or FormatException is thrown, and parsing
                    // then continues under the new Type.
                    if (valuesData.Length < 3) throw new FormatException();
                    var newType = SnapEnumParser.CharAsSectionTypeInner(valuesData[1], this.Type);
                    if (!Enum.GetName(typeof(SectionType), newType).StartsWith("Z_Wave_Data_"))
                        throw new FormatException("Unknown Z-Wave data type");
                    this.Type = newType;
                    ParseSingleValues(valuesData.Substring(2));
                    break;
                case SectionType.InputData:
                    // This uses the same layout as Z_Wave_Data but requires the 'InputData_'
                    // prefix.
                    if (valuesData.Length < 3) throw new FormatException();
                    var newType2 = SnapEnumParser.CharAsSectionTypeInner(valuesData[1], this.Type);
                    if (!Enum.GetName(typeof(SectionType), newType2).StartsWith("InputData_"))
                        throw new FormatException("Unknown Input data type");
                    this.Type = newType2;
                    ParseSingleValues(valuesData.Substring(2));
                    break;
                case SectionType.OutputData:
                    // This uses the same layout as Z_Wave_Data but requires the 'OutputData_'
                    // prefix.
                    if (valuesData.Length < 3) throw new FormatException();
                    var newType3 = SnapEnumParser.CharAsSectionTypeInner(valuesData[1], this.Type);
                    if (!Enum.GetName(typeof(SectionType), newType3).StartsWith("OutputData_"))
                        throw new FormatException("Unknown Output data type");
                    this.Type = newType3;
                    ParseSingleValues(valuesData.Substring(2));
                    break;
                case SectionType.Z_WAVE_AdvancedParameter:
                    value = Utils.Functions.GetFirstNumberInt(valuesData, out correction, false, false);
                    this.Values.Add(value);
                    if (valuesData[correction] != 'l') throw new FormatException($"In section Z-Wave Advanced, 'l' character is expected after first value.");
                    valuesData = valuesData.Substring(correction + 1);

                    value2 = Utils.Functions.GetFirstNumberInt(valuesData, out correction, false, false);
                    // The middle value must be 1, 2 or 4, and the third is read unsigned, so
                    // '12l2v300' gives [12, 2, 300u].
                    if (value2 == 1 || value2 == 2 || value2 == 4)
                        this.Values.Add(value2);
                    else
                        throw new FormatException($"Only values {{1, 2, 4}} are expected.");

                    if (valuesData[correction] != 'v') throw new FormatException($"In section Z-Wave Advanced, 'v' character is expected after second value.");
                    valuesData = valuesData.Substring(correction + 1);

                    valueUInt = Utils.Functions.GetFirstNumberUnsignedInt(valuesData, out correction, false);
                    this.Values.Add(valueUInt);
                    break;
                case SectionType.Active:
                case SectionType.Inactive:
                    break;
                case SectionType.Unknown:
                default:
                    // Unrecognised types keep the whole remainder as one string, which Serialize
                    // does not write back.
                    this.Values.Add(valuesData);
                    break;
            }
        }

        /// <summary>
        /// Chains to the string constructor with an empty string only to create the Values list,
        /// and that parse does nothing. Type and the given values are then set directly with no
        /// check against the type, e.g. (Number, 5) serializes as 'a5'.
        /// </summary>
        public SectionValue(SectionType type, params object[] data) : this(String.Empty)
        {
            this.Type = type;
            foreach (var d in data)
            {
                this.Values.Add(d);
            }
        }
        public SectionValue(string data)
        {
            this.RawData = data;
            // Values must exist before DeserializeFrom runs, because it clears the list first.
            this.Values = new List<object>(2);
            DeserializeFrom(this.RawData);
        }
        /// <summary>
        /// The value list is copied into a new List, so adding or removing values on the copy
        /// leaves the source unchanged, though the boxed value objects are shared.
        /// </summary>
        public SectionValue(SectionValue copyFrom)
        {
            this.RawData = Utils.Functions.StringClone(copyFrom.RawData);
            this.Type = copyFrom.Type;
            this.Values = new List<object>(copyFrom.Values);
        }

        public object Clone()
        {
            return new SectionValue(this);
        }
        /// <summary>
        /// Values is replaced with a new list rather than refilled, so a list obtained earlier from
        /// Values keeps its old contents.
        /// </summary>
        public void CopyFrom(SectionValue copyFrom)
        {
            this.RawData = Utils.Functions.StringClone(copyFrom.RawData);
            this.Type = copyFrom.Type;
            this.Values = new List<object>(copyFrom.Values);
        }
    }
}
