/*
 * Builds SmartDevice objects from section values, device classes or XML, and turns them back into
 * write sections or XML. It exposes catalogs of known parameters and known devices, converts
 * section values into advanced parameters, and lists the advanced parameters of a device.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.Snap.Packets;

namespace GaltaLio.Services
{
    public interface ISmartDeviceService
    {
        SmartDevice CreateSmartDeviceFromSections(ICollection<SectionValue> data);
        SmartDevice CreateInstanceFromClass(SmartDeviceClass deviceClass, int serial);
        ICollection<SectionValue> GetWriteSections(SmartDevice smartDevice);
        SmartDevice CreateSmartDeviceFromXml(XmlSmartDeviceBase xmlSmart);
        string ProductIdToManufacturerName(int manufacturerId);
        ICollection<XmlSmartDeviceBase> ConvertToXmlSmartDevices(ICollection<SmartDevice> smartDevices);
        SmartDeviceAdvancedParameter SectionValueToAdvancedParameter(SectionValue sectionValue, SmartDevice device);
        SmartDeviceAdvancedParameter[] KnownParameters { get; }
        SmartDeviceKnownDevice[] KnownDevices { get; }
        bool IsSupportedKnownType(SmartDeviceKnownDevice knownType);
        ICollection<SmartDeviceAdvancedParameter> GetAdvancedParameters(SmartDevice smartDevice);
        /// <summary>
        /// Takes the parameters to use and the uint values to write as two separate collections.
        /// </summary>
        ICollection<SectionValue> GetWriteSectionsAdvanced(SmartDevice smartDevice, ICollection<SmartDeviceAdvancedParameter> paramsToUse, ICollection<uint> valuesToUse);
    }
}
