using System;
using System.Collections.Generic;
using GaltaLio.Domain.Snap.Packets;

namespace GaltaLio.Services.DeviceBuilder
{
    /// <summary>
    /// The SectionValue lookups in the form the device builder calls them, on the section list.
    /// </summary>
    internal static class SectionValueExtensions
    {
        public static T GetValueOfType<T>(this ICollection<SectionValue> sections, SectionType sectionType, int valueId = 0, int sectionIndex = 0)
            where T : IConvertible
        {
            return SectionValue.GetValueOfType<T>(sections, sectionType, valueId, sectionIndex);
        }

        public static T GetValueIfAny<T>(this ICollection<SectionValue> sections, SectionType searchType, T defaultValue = default, int valueId = 0, int sectionIndex = 0)
            where T : IConvertible
        {
            return SectionValue.GetValueIfAny(sections, searchType, defaultValue, valueId, sectionIndex);
        }
    }
}
