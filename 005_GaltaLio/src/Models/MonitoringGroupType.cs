namespace GaltaLio.Models
{
	public enum MonitoringGroupType
	{
		None = 0,

		Zone,

		Output,

		Partition,

		DualSim,

		SingleSim,

		// Groups the configuration pages read that no member above stands for.
		Grouped,
		UnGrouped,
		Alarms,
		Troubles,
		Restores,
		Backup,
		DualPath
	}
}
