using System.Globalization;

namespace GaltaLio.Utils
{
    /// <summary>
    /// Shared settings for talking to panels and transmitters; values are static readonly, so they
    /// are fixed at type initialization and read at runtime.
    /// </summary>
    public static class Constants
    {
        public static readonly System.Uri ValnotecPageUri = new System.Uri("https://www.vendor.example/");

        public static readonly string ValnotecPage = "www.vendor.example";

        /// <summary>
        /// Milliseconds, so 60000 is one minute.
        /// </summary>
        public static readonly int ConnectTimeout = 60000;

        public static readonly int LogEventsLimit = 50000;

        public static readonly string TechnicalSupportNumber = "+48 00 000 00 00";

        /// <summary>
        /// Parses and prints decimals with a dot whatever the current culture, so values stay
        /// readable across locales.
        /// </summary>
        public static readonly System.Globalization.NumberFormatInfo FormatProviderWithDot = new NumberFormatInfo
        {
            NumberDecimalSeparator = "."
        };

        public static readonly int AddToTEOLInput = 8;

        /// <summary>
        /// Minimal firmware version that is required to work with Configurator. Lower versions will not be supported
        /// due to lack of new devices between those versions.
        /// </summary>
        public static readonly string FirmwareCompatibility_CPX300W = "3.1.7";

        public static readonly string DefaultControlPanelServiceCode = "0000";

        /// <summary>
        /// Panel and transmitter default installer codes are both "2222"; changing one does not
        /// change the other.
        /// </summary>
        public static readonly string DefaultControlPanelInstallerCode = "2222";

        public static readonly string DefaultTransmitterServiceCode = "1111";

        public static readonly string DefaultTransmitterInstallerCode = "2222";
    }
}
