/*
 * Kinds of password dialog, numbered in declaration order from ServiceOrInstallerCode = 0, so
 * ServiceCode is 6.
 */
namespace GaltaLio.Models
{
	public enum PasswordDialogType
	{
		ServiceOrInstallerCode = 0,

		OsmPassword,

		OsmData,

		FirmwareCode,

		MonitorDeviceCode,

		DeviceTemporarilyBlocked,

		ServiceCode
	}
}
