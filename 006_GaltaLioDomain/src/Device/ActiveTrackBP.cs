/*
 * Defines the ActiveTrackBP variant: unsupported, AG family, 7680 of memory and a 256 receive
 * buffer, with empty counts, support flags and built-in modules.
 */
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.Outputs;
using GaltaLio.Resources;

namespace GaltaLio.Domain.Device
{
  public class ActiveTrackBP : AtDevice
  {
    public override DeviceType Type
    {
      get
      {
        return DeviceType.ActiveTrackBP;
      }
    }

    public ActiveTrackBP()
    {
      Supported = false;
      Counts = new DeviceCounts();
      // Matches needs HasPlatformCBasedModule, GpsDisabled and HasLowCurrentModule together. For
      // example, such hardware with GPS disabled but no low-current module falls to ActiveTrack2
      // instead.
      Properties = new DeviceProperties()
      {
        FamilyType = FamilyType.AG,
        Support = new DeviceSupportedProperties()
        {
        },
        Hardware = new DeviceHardware()
        {
          MemorySize = 7680,
          Matches = hw => (hw.Family == 2 && hw.Inputs == 5 && hw.HasPlatformCBasedModule && hw.GpsDisabled && hw.HasLowCurrentModule),
          RecvBufferSize = 256,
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
