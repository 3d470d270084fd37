/*
 * Converts smart devices between three forms: lists of section values, XML device records, and the
 * SmartDevice class hierarchy. The constructor collects the types marked with
 * SmartDeviceAttribute, and CreateInstanceFromClass uses that list to pick a concrete class. Both
 * reading paths, from sections and from XML, call it first and then copy fields per device class.
 * GetWriteSections and GetWriteSectionsAdvanced go the other way and build section lists that
 * start with the serial number. Advanced parameters are offered only for devices whose class,
 * manufacturer and type equal an entry in the static known-device table, and each parameter
 * definition is bound to one of those entries.
 */
using GaltaLio.Domain;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.Snap;
using GaltaLio.Utils;
using GaltaLio.Utils.Extensions;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using static GaltaLio.Domain.SmartDevices.SmartDeviceAdvancedParameter;

namespace GaltaLio.Services
{
    public class SmartDeviceService : ISmartDeviceService
    {
        /// <summary>
        /// Display names by manufacturer id; ProductIdToManufacturerName formats any id not listed
        /// here as hex.
        /// </summary>
        private static readonly Dictionary<int, string> ManufacturerNames = new Dictionary<int, string>
        {
            {271, "Fibaro"},
            {328, "Eurotronics"},
            {614, "Siterwell"}
        };
        /// <summary>
        /// KnownParameters refers to entries of this table by array position (0, 2, 3 and 8), so
        /// reordering or inserting entries here changes which device each parameter definition
        /// belongs to.
        /// </summary>
        private static readonly SmartDeviceKnownDevice[] KnownDevicesStatic = new[]
        {
            new SmartDeviceKnownDevice {Manufacturer = 271, Type = 4865, Class = (int) SmartDeviceClass.Thermostat},
            new SmartDeviceKnownDevice {Manufacturer = 271, Type = 1536, Class = (int) SmartDeviceClass.Wallplug},
            new SmartDeviceKnownDevice {Manufacturer = 271, Type = 1538, Class = (int) SmartDeviceClass.Wallplug},
            new SmartDeviceKnownDevice {Manufacturer = 271, Type = 258, Class = (int) SmartDeviceClass.Dimmer},
            new SmartDeviceKnownDevice {Manufacturer = 271, Type = 1792, Class = (int) SmartDeviceClass.DoorWindow},
            new SmartDeviceKnownDevice {Manufacturer = 271, Type = 1794, Class = (int) SmartDeviceClass.DoorWindow},
            new SmartDeviceKnownDevice {Manufacturer = 271, Type = 2048, Class = (int) SmartDeviceClass.PIR},
            new SmartDeviceKnownDevice {Manufacturer = 271, Type = 2049, Class = (int) SmartDeviceClass.PIR},
            new SmartDeviceKnownDevice {Manufacturer = 271, Type = 5121, Class = (int) SmartDeviceClass.Wallplug }
        };

        /// <summary>
        /// Filled once in the constructor and only read afterwards; its order is the order GetTypes
        /// returns, which decides the winner when several types report the same Class.
        /// </summary>
        private readonly IList<Type> _smartTypes = new List<Type>();

        /// <summary>
        /// Returns the shared static array itself, so any change a caller makes to it is seen by
        /// every instance.
        /// </summary>
        public SmartDeviceKnownDevice[] KnownDevices => KnownDevicesStatic;

        /// <summary>
        ///  Note, This is to be a static list including all known advanced parameters.
        ///  It does not represent specific devices that are registered in the network. 
        /// </summary>
        public SmartDeviceAdvancedParameter[] KnownParameters { get; } = new[]
        {
            new SmartDeviceAdvancedParameter(KnownDevicesStatic[3]) { Id = 9, DefaultValue = 1, Name = Resources.Resource.AdvancedParameter_Dimmer_9_Fibaro},
            new SmartDeviceAdvancedParameter(KnownDevicesStatic[3]) { Id = 13, Name = Resources.Resource.AdvancedParameter_Dimmer_13_Fibaro },
            new SmartDeviceAdvancedParameter(KnownDevicesStatic[3]) { Id = 14, Name = Resources.Resource.AdvancedParameter_Dimmer_14_Fibaro, IsReadOnly = true},
            new SmartDeviceAdvancedParameter(KnownDevicesStatic[3]) { Id = 15, Name = Resources.Resource.AdvancedParameter_Dimmer_15_Fibaro, DefaultValue = 30},
            new SmartDeviceAdvancedParameter(KnownDevicesStatic[3]) { Id = 19, Name = Resources.Resource.AdvancedParameter_Dimmer_19_Fibaro},
            new SmartDeviceAdvancedParameter(KnownDevicesStatic[3]) { Id = 20, Name = Resources.Resource.AdvancedParameter_Dimmer_20_Fibaro},
            new SmartDeviceAdvancedParameter(KnownDevicesStatic[3]) { Id = 34, Name = Resources.Resource.AdvancedParameter_Dimmer_34_Fibaro, DefaultValue = 1},

            new SmartDeviceAdvancedParameter(KnownDevicesStatic[2]) {Id = 2, Name = Resources.Resource.AdvancedParameter_WallPlug_2_Fibaro_EF, DefaultValue = 1},
            new SmartDeviceAdvancedParameter(KnownDevicesStatic[2]) {Id = 41, Name = Resources.Resource.AdvancedParameter_WallPlug_41_Fibaro_EF, DefaultValue = 1},
            new SmartDeviceAdvancedParameter(KnownDevicesStatic[2]) {Id = 42, Name = Resources.Resource.AdvancedParameter_WallPlug_42_Fibaro_EF},

            new SmartDeviceAdvancedParameter(KnownDevicesStatic[8]) {Id = 2, Name = Resources.Resource.AdvancedParameter_WallPlug_2_Fibaro_EF, DefaultValue = 1},
            new SmartDeviceAdvancedParameter(KnownDevicesStatic[8]) {Id = 41, Name = Resources.Resource.AdvancedParameter_WallPlug_41_Fibaro_EF, DefaultValue = 1},
            new SmartDeviceAdvancedParameter(KnownDevicesStatic[8]) {Id = 42, Name = Resources.Resource.AdvancedParameter_WallPlug_42_Fibaro_EF},

            new SmartDeviceAdvancedParameter(KnownDevicesStatic[0]) { Id = 2, Length = 4, Name = Resources.Resource.AdvancedParameter_Thermostat_2_Fibaro, DefaultValue = 1},
            new SmartDeviceAdvancedParameter(KnownDevicesStatic[0]) { Id = 3, Length = 4, Name = Resources.Resource.AdvancedParameter_Thermostat_3_Fibaro, IsReadOnly = true}
        };

        /// <summary>
        /// Inherit is passed as true, so a type can also qualify through an attribute declared on a
        /// base class.
        /// </summary>
        public SmartDeviceService(IParserService snapParserService)
        {
            foreach (var type in Assembly.GetAssembly(typeof(SmartDevice)).GetTypes())
                if (type.GetCustomAttributes(typeof(SmartDeviceAttribute), true).Length > 0)
                    _smartTypes.Add(type);
        }

        /// <summary>
        /// Constructs one object of each registered type, passing serial to its constructor, and
        /// returns the first whose Class equals deviceClass. Every registered type therefore needs
        /// a public constructor that takes an int. When nothing matches, a plain SmartDevice
        /// carrying the serial is returned.
        /// </summary>
        public SmartDevice CreateInstanceFromClass(SmartDeviceClass deviceClass, int serial)
        {
            foreach (var type in _smartTypes)
            {
                var instance = (SmartDevice)Activator.CreateInstance(type, serial);
                if (instance.Class == deviceClass) return instance;
            }

            return new SmartDevice(serial);
        }

        /// <summary>
        /// Reads the common fields with defaults for missing sections (serial 0, class character
        /// 'U', empty name), builds the concrete class from the class character, then fills
        /// class-specific state. Any exception is swallowed and a bare SmartDevice is returned, so
        /// callers get no error signal.
        /// </summary>
        public SmartDevice CreateSmartDeviceFromSections(ICollection<SectionValue> sections)
        {
            try
            {
                // The serial lives in the Ninetyone section, the same one GetWriteSections writes
                // it to.
                var serial = SectionValue.GetValueOfType<int>(sections, SectionType.Ninetyone, 0);
                var manufacturer = SectionValue.GetValueOfType<int>(sections, SectionType.Z_Wave_Data_Manufacturer, 0);
                var productType = SectionValue.GetValueOfType<int>(sections, SectionType.Z_Wave_Data_Id, 0);
                var deviceType = SectionValue.GetValueOfType<int>(sections, SectionType.Z_Wave_Data_Type, 0);
                var name = SectionValue.GetValueIfAny(sections, SectionType.Name, string.Empty);
                var dClass = SectionValue.GetValueIfAny(sections, SectionType.Z_WAVE_Class, 'U');
                var rule = SectionValue.GetValueIfAny(sections, SectionType.Z_Wave_Data_Rule, 0);

                // The switch below tests smartDevice.Class rather than dClass, because the
                // object's Class comes from whichever registered type matched, or from the base
                // class when none did.
                var smartDevice = CreateInstanceFromClass(dClass.CharAsSmartDeviceClass(), serial);
                smartDevice.ProductId = productType;
                smartDevice.Manufacturer = manufacturer;
                smartDevice.TypeId = deviceType;
                smartDevice.Name = name;
                smartDevice.Rule = rule;

                switch (smartDevice.Class)
                {

                    case SmartDeviceClass.Thermostat:
                        var device = smartDevice as SmartDeviceThermostat;

                        // A missing current temperature reads as -1.0, unlike the set temperature,
                        // which defaults to 0.0.
                        var temperatureCurrent = SectionValue.GetValueIfAny(sections, SectionType.Z_WAVE_TemperatureCurrent, -1.0);
                        device.TemperatureCurrent = temperatureCurrent;

                        var temperatureSet = SectionValue.GetValueIfAny(sections, SectionType.Z_WAVE_TemperatureSet, 0.0);
                        device.TemperatureSet = temperatureSet;

                        var powerLevel = SectionValue.GetValueIfAny(sections, SectionType.Z_WAVE_PowerLevel, 0);
                        device.PowerLevel = powerLevel;

                        smartDevice = device;
                        break;

                    case SmartDeviceClass.Wallplug:
                        // These cases only re-cast; the state of wallplugs, door/window sensors
                        // and PIRs comes solely from the ISmartDeviceBasic and ISmartDeviceAlarm
                        // checks below.
                        smartDevice = smartDevice as SmartDeviceWallplug;
                        break;

                    case SmartDeviceClass.Dimmer:
                        var deviceD = smartDevice as SmartDeviceDimmer;

                        var dLevel = SectionValue.GetValueIfAny(sections, SectionType.Z_WAVE_DimmerLevel, 0);
                        deviceD.DimmerLevel = dLevel;
                        // Dimmers take their basic state from the level: level 40 gives 255, level
                        // 0 gives 0.
                        deviceD.BasicState = dLevel > 0 ? 255 : 0;

                        // GetWriteSections writes level and time into this same section, and the
                        // trailing 1 here selects that second value as the dimmer time.
                        var dTime = SectionValue.GetValueIfAny(sections, SectionType.Z_WAVE_DimmerLevel, 0, 1);
                        deviceD.DimmerTime = dTime;
                         
                        smartDevice = deviceD;
                        break;

                    case SmartDeviceClass.DoorWindow:
                        smartDevice = smartDevice as SmartDeviceDoorWindow;
                        break;

                    case SmartDeviceClass.PIR:
                        smartDevice = smartDevice as SmartDevicePIR;
                        break;
                }

                // Dimmers are excluded because their BasicState was already derived from the
                // level, and reading the basic state section would overwrite it.
                if (smartDevice is ISmartDeviceBasic basic && !(smartDevice is SmartDeviceDimmer))
                {
                    var basicState = SectionValue.GetValueIfAny(sections, SectionType.Z_WAVE_BasicState, 0);
                    basic.BasicState = basicState;
                }

                // Applies to any class implementing ISmartDeviceAlarm; a missing alarm section
                // gives 0.
                if (smartDevice is ISmartDeviceAlarm alarm)
                {
                    var alarmState = SectionValue.GetValueIfAny(sections, SectionType.Z_WAVE_AlarmState, 0);
                    alarm.AlarmState = alarmState;
                }

                return smartDevice;
            }
            catch (Exception)
            {
                // Reached for any failure above, for example a NullReferenceException when an 'as'
                // cast yields null; the result is built without a serial.
                return new SmartDevice();
            }
        }

        /// <summary>
        /// Every device gets serial, name and rule sections, followed by basic state and
        /// class-specific values. Manufacturer, product and type ids are never written.
        /// </summary>
        public ICollection<SectionValue> GetWriteSections(SmartDevice smartDevice)
        {

            // Add base settings.
            var sectionValues = new List<SectionValue>
            {
                new SectionValue(SectionType.Ninetyone, smartDevice.SerialNumber),
                new SectionValue(SectionType.Name, smartDevice.Name),
                new SectionValue(SectionType.Z_Wave_Data_Rule, smartDevice.Rule)
            };

            // Add basic state for all except dimmers, since dimmers take a level, which represents the basic state. 
            if (smartDevice is ISmartDeviceBasic basic && !(smartDevice is SmartDeviceDimmer))
            {
                var basicState = basic.BasicState;
                sectionValues.Add(new SectionValue(SectionType.Z_WAVE_BasicState, basicState));
            }

            switch (smartDevice.Class)
            {
                case SmartDeviceClass.Thermostat:
                    // Only the set temperature is written; current temperature and power level are
                    // read in but never sent back.
                    var device = smartDevice as SmartDeviceThermostat;
                    sectionValues.AddRange(new[]
                    {
                        new SectionValue(SectionType.Z_WAVE_TemperatureSet, device.TemperatureSet),
                    });
                    break;

                case SmartDeviceClass.Wallplug:
                    break;

                case SmartDeviceClass.Dimmer:
                    var device1 = smartDevice as SmartDeviceDimmer;
                    // A zero basic state always writes level 0, whatever DimmerLevel holds. For
                    // example, BasicState 0 with DimmerLevel 60 writes 0, while BasicState 255
                    // writes 60, plus DimmerTime as a second value when IsDimmerTimeAvailable is
                    // true.
                    if (device1.BasicState != 0)
                    {
                        sectionValues.AddRange(new[]
                        {
                            device1.IsDimmerTimeAvailable
                                ? new SectionValue(SectionType.Z_WAVE_DimmerLevel, device1.DimmerLevel, device1.DimmerTime)
                                : new SectionValue(SectionType.Z_WAVE_DimmerLevel, device1.DimmerLevel)
                        });
                    }
                    else
                    {
                        sectionValues.Add(new SectionValue(SectionType.Z_WAVE_DimmerLevel, 0));
                    }
                    break;

                case SmartDeviceClass.DoorWindow:
                    break;

                case SmartDeviceClass.PIR:
                    break;
            }

            return sectionValues;
        }

        /// <summary>
        /// Returns null rather than an empty list when the two collections differ in length.
        /// Otherwise it pairs them by position, sets each parameter's Value (changing the caller's
        /// objects) and appends its AsSectionValue after the serial. For example, two parameters
        /// with values 1 and 30 give three sections: the serial, then the two parameter sections
        /// taken after their values were set.
        /// </summary>
        public ICollection<SectionValue> GetWriteSectionsAdvanced(SmartDevice smartDevice, ICollection<SmartDeviceAdvancedParameter> paramsToUse, ICollection<uint> valuesToUse)
        {
            if (paramsToUse.Count != valuesToUse.Count) return null;

            // Add base settings.
            var sectionValues = new List<SectionValue>
            {
                new SectionValue(SectionType.Ninetyone, smartDevice.SerialNumber)
            };

            for (var i = 0; i < paramsToUse.Count; i++)
            {
                // ElementAt is needed because ICollection has no indexer; both collections must
                // enumerate in matching order for the pairing to be right.
                var currentParameter = paramsToUse.ElementAt(i);
                currentParameter.Value = valuesToUse.ElementAt(i);
                sectionValues.Add(currentParameter.AsSectionValue);
            }

            return sectionValues;
        }

        /// <summary>
        /// Unlike the section path, nothing is caught here. An XML object whose subtype does not
        /// match the device class makes the 'as' cast yield null, and the resulting exception
        /// reaches the caller.
        /// </summary>
        public SmartDevice CreateSmartDeviceFromXml(XmlSmartDeviceBase xmlSmart)
        {
            var smartDevice = CreateInstanceFromClass(xmlSmart.Class, xmlSmart.SerialNumber);
            smartDevice.Manufacturer = xmlSmart.Manufacturer;
            smartDevice.Name = xmlSmart.Name;
            smartDevice.ProductId = xmlSmart.ProductId;
            smartDevice.Rule = xmlSmart.Rule;
            smartDevice.TypeId = xmlSmart.TypeId; 
            smartDevice.AdvancedParameters = xmlSmart.AdvancedParameters;

            switch (smartDevice.Class)
            {
                case SmartDeviceClass.Thermostat:
                    var device = smartDevice as SmartDeviceThermostat;
                    var dto = xmlSmart as XmlSmartDeviceThermostat;
                    device.TemperatureCurrent = dto.TemperatureCurrent;
                    device.TemperatureSet = dto.TemperatureSet;
                    smartDevice = device;
                    break;

                case SmartDeviceClass.Wallplug:
                    var deviceP = smartDevice as SmartDeviceWallplug;
                    var dtoP = xmlSmart as XmlSmartDeviceWallplug;
                    deviceP.BasicState = dtoP.BasicState;
                    deviceP.LineOut = dtoP.LineOut;
                    smartDevice = deviceP;
                    break;

                case SmartDeviceClass.Dimmer:
                    var deviceD = smartDevice as SmartDeviceDimmer;
                    var dtoD = xmlSmart as XmlSmartDeviceDimmer;
                    deviceD.BasicState = dtoD.BasicState;
                    deviceD.DimmerLevel = dtoD.DimmerLevel;
                    deviceD.DimmerTime = dtoD.DimmerTime;
                    deviceD.LineOut = dtoD.LineOut;
                    smartDevice = deviceD;
                    break;

                case SmartDeviceClass.DoorWindow:
                    var deviceDW = smartDevice as SmartDeviceDoorWindow;
                    var dtoDW = xmlSmart as XmlSmartDeviceDoorWindow;
                    deviceDW.AlarmState = dtoDW.AlarmState;
                    deviceDW.BasicState = dtoDW.BasicState;
                    deviceDW.LineIn = dtoDW.LineIn;
                    smartDevice = deviceDW;
                    break;

                case SmartDeviceClass.PIR:
                    var devicePir = smartDevice as SmartDevicePIR;
                    var dtoPir = xmlSmart as XmlSmartDevicePIR;
                    devicePir.AlarmState = dtoPir.AlarmState;
                    devicePir.BasicState = dtoPir.BasicState;
                    devicePir.LineIn = dtoPir.LineIn;
                    smartDevice = devicePir;
                    break;
            }

            return smartDevice;
        }

        /// <summary>
        /// Listed ids return their stored name, and any other id becomes four uppercase hex digits:
        /// 600 gives "0258".
        /// </summary>
        public string ProductIdToManufacturerName(int manufacturerId)
        {
            return ManufacturerNames.ContainsKey(manufacturerId) 
                ? ManufacturerNames[manufacturerId] 
                : manufacturerId.ToString("X4");
        }

        public ICollection<XmlSmartDeviceBase> ConvertToXmlSmartDevices(ICollection<SmartDevice> smartDevices)
        {
            // A null input yields an empty list and null entries are skipped, so the result can be
            // shorter than the input.
            return smartDevices?
                .Where(e => e != null)
                .Select(e => e.GetXmlSmartDevice())
                .ToList() ?? new List<XmlSmartDeviceBase>();
        }

        /// <summary>
        /// The section must carry at least three values, in the order parameter id, length, value.
        /// The device's class, manufacturer and type must equal a known device, and id and length
        /// must match a definition in KnownParameters. Any miss returns null.
        /// </summary>
        public SmartDeviceAdvancedParameter SectionValueToAdvancedParameter(SectionValue sectionValue, SmartDevice device)
        {
            // Check vs Section parameters.
            if (sectionValue == null || sectionValue.Values.Count < 3 || sectionValue.Type != SectionType.Z_WAVE_AdvancedParameter) return null;

            // Check Supported Device Type.
            var deviceType = new SmartDeviceKnownDevice
            {
                Class = (int)device.Class,
                Manufacturer = device.Manufacturer,
                Type = device.TypeId
            };
            var match = KnownDevices.FirstOrDefault(d => d.Equals(deviceType));
            if (match == null) return null;

            var advancedParameter = new SmartDeviceAdvancedParameter(match)
            {
                Id = (int)sectionValue.Values[0],
                Length = (int)sectionValue.Values[1]
            };
            var knownParameter = KnownParameters.FirstOrDefault(p => p.MatchesParameterWithKnownType(advancedParameter));
            if (knownParameter == null) return null;

            // The returned object is the entry from KnownParameters itself, so the Value set here
            // stays on that entry for later callers of this instance, including
            // GetAdvancedParameters.
            knownParameter.Value = (uint)sectionValue.Values[2];

            return knownParameter;
        }

        public bool IsSupportedKnownType(SmartDeviceKnownDevice knownType)
        {
            // Matching uses Equals, not reference identity, because callers pass separately built
            // keys.
            return KnownDevices.Any(d => d.Equals(knownType));
        }

        /// <summary>
        /// Unsupported devices get an empty list. Supported ones get the definitions bound to the
        /// equal known device; for example, a device equal to table entry 3 gets its seven
        /// parameters.
        /// </summary>
        public ICollection<SmartDeviceAdvancedParameter> GetAdvancedParameters(SmartDevice smartDevice)
        {
            if (!IsSupportedKnownType(smartDevice.KnownType)) return new List<SmartDeviceAdvancedParameter>();

            return KnownParameters.Where(p => p.KnownType.Equals(smartDevice.KnownType)).ToList();
        }
    }
}
