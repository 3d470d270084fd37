namespace GaltaLio.Models
{
	public enum MonitoringGroupType
	{
		None = 0,

		Zone,

		Output,

		Partition,

		DualSim,

		SingleSim
	}
}
