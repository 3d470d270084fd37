/*
 * A smart device contract: identity, class, manufacturer, node, rule and display data, plus
 * cloning. Four separate one-property interfaces add basic, alarm, input and output state, so an
 * implementing type adds only the ones it needs.
 */
using System;
using System.ComponentModel;

namespace GaltaLio.Domain.SmartDevices
{
    public interface ISmartDevice : ICloneable
    {
        /// <summary>
        /// SerialNumber and Node have no setter here, while ProductId, TypeId, Manufacturer and
        /// Rule do.
        /// </summary>
        int SerialNumber { get; }
        int ProductId { get; set; }
        string Name { get; set; }
        int TypeId { get; set; }
        SmartDeviceClass Class { get; set; }
        int Manufacturer { get; set; }
        int Node { get; }
        int Rule { get; set; }

        string DisplayName { get; }
        string IconResourceName { get; }
    }

    /// <summary>
    /// None of these four interfaces derives from ISmartDevice, so holding one says nothing about
    /// whether the object is also an ISmartDevice.
    /// </summary>
    public interface ISmartDeviceBasic
    {
        int BasicState { get; set; }
    }

    public interface ISmartDeviceAlarm
    {
        int AlarmState { get; set; }
    }
    public interface ISmartDeviceInput
    {
        int LineIn { get; set; }
    }

    public interface ISmartDeviceOutput
    {
        int LineOut { get; set; }
    }
}
