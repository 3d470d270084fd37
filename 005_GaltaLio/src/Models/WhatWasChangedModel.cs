/*
 * Flags which settings areas changed. AnythingChanged ORs detectors, users and system
 * configuration, counts smart devices only when asked to, and never looks at
 * SettingNotSavedByWireless.
 */
namespace GaltaLio.Models
{
    public class WhatWasChangedModel
    {
        public bool DetectorsGroup { get; set; }
        public bool UsersGroup { get; set; }
        public bool SystemConfiguration { get; set; }
        public bool SmartDevices { get; set; }
        public bool SettingNotSavedByWireless { get; set; }
        
        public bool AnythingChanged(bool includeSmartDevices = false)
        {
            return DetectorsGroup || UsersGroup || SystemConfiguration || (includeSmartDevices && SmartDevices);
        }
    }
}
