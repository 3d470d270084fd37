namespace VALNOTEC.Config.Two.Core.Utils
{
    using GaltaLio.Utils;

    public static class Constants
    {
        /// <summary>
        /// Shown as the application title and name.
        /// </summary>
        public static readonly string AppName = "VALNOTEC Config 2.0";

        /// <summary>
        /// Width in device independent units of the collapsed left menu.
        /// </summary>
        public static readonly double LeftMenuHiddenWidth = 38;

        /// <summary>
        /// Re-exported from GaltaLio so the app layer reads one shared default.
        /// </summary>
        public static readonly string DefaultControlPanelServiceCode = GaltaLio.Utils.Constants.DefaultControlPanelServiceCode;

        public static readonly string DefaultTransmitterServiceCode = GaltaLio.Utils.Constants.DefaultTransmitterServiceCode;
    }
}
