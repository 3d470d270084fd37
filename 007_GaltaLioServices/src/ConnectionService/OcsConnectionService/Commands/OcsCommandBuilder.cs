using GaltaLio.Services.OsmCommandClient;

namespace GaltaLio.Services.ConnectionService.OcsConnectionService.Commands
{
    public static class OcsCommandBuilder
    {
        /// <summary>
        /// The attribute is sent by its numeric enum value, not its name.
        /// </summary>
        public static string GetAttribute(DeviceAttribute attribute)
        {
            return $"GETATTRIBUTE={(int) attribute.Name}";
        }

		/// <summary>
		/// The code is appended as is, with no escaping.
		/// </summary>
		public static string UnlockFirmwareUpdate(string code)
		{
			return "TMPUNLOCKFRMW=" + code;
		}
	}
}
