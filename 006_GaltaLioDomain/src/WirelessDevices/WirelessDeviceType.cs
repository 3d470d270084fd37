/*
 * Wireless device kinds with explicit values 0 to 12. SmartTag's Description is SmartTagMarker,
 * and only members up to Siren (7) carry Description attributes.
 */
using System.ComponentModel;

namespace GaltaLio.Domain.WirelessDevices
{
    public enum WirelessDeviceType
    {
        [Description("Detector")]
        Detector = 0,

        [Description("MotionDetector")]
        MotionDetector = 1,

        [Description("MotionDetectorPircam")]
        MotionDetectorPircam = 2,

        [Description("MagneticContact")]
        MagneticContact = 3,

        [Description("SmartTagMarker")]
        SmartTag = 4,

        [Description("Keypad")]
        Keypad = 5,

        [Description("RemoteController")]
        RemoteController = 6,

        [Description("Siren")]
        Siren = 7,

        // Members that no name above stands for.
        Curtain = 8,
        /// <summary>
        /// Like Curtain (8), these members from 9 to 12 have no Description attribute.
        /// </summary>
        Passive = 9,
        PassiveCurtain = 10,
        LeakageSensor = 11,
        DetectorGlass = 12
    }
}
