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
		DualPath,

		// Groups the event factories build.
		Inputs,
		Outputs,
		Partitions,
		Full,
		InputsGroup,
		OutputsGroup,
		PartitionsGroup,
		Input,
		Sim1,
		ControlPanel,
		ZoneEvent,
		Alarm,
		SmartHomeBackup,
		SmartHomeMain,
		ZoneSensor,
		WireOutput,
		Information
	}
}
