/*
 * Kinds of connection task, numbered in order from ReadConfig = 0, so RunSmartDeviceScene is 11.
 */
namespace GaltaLio.Models
{
	public enum ConnectionTaskType
	{
		ReadConfig = 0,
		WriteConfig,
		UpdateFirmware,
		EventHistory,
		DetectDevice,
		RestoreDefault,
		ReadSingleSmart,
		WriteSingleSmart,
		PairUnpairSmart,
		RemoveDevices,
		RefreshSmart,
		RunSmartDeviceScene
	}
}
