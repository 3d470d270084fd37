/*
 * Defines the ActiveTrack2 variant, unsupported and in the AG family.
 */
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.Outputs;
using GaltaLio.Resources;

namespace GaltaLio.Domain.Device
{
	public class ActiveTrack2 : AtDevice
	{
		public override DeviceType Type
		{
			get
			{
				return DeviceType.ActiveTrack2;
			}
		}

		public ActiveTrack2()
		{
			Supported = false;
			Counts = new DeviceCounts();
			// MemorySize and RecvBufferSize are not set here, so they keep DeviceHardware's own
			// initial values. Matches takes HasPlatformCBasedModule hardware unless it has both
			// GpsDisabled and HasLowCurrentModule, which is the case ActiveTrackBP takes.
			Properties = new DeviceProperties()
			{
				FamilyType = FamilyType.AG,
				Support = new DeviceSupportedProperties()
				{
				},
				Hardware = new DeviceHardware()
				{
					Matches = hw => (hw.Family == 2 && hw.Inputs == 5 && hw.HasPlatformCBasedModule && (!hw.GpsDisabled || !hw.HasLowCurrentModule)),
					BuiltInModules = new DeviceModule[]
					{
					},
				},
				LogoImageName = "None",
				BlankFileName = "None",
			};
		}
	}
}
