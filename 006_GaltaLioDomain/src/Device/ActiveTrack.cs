/*
 * Defines the first ActiveTrack variant: an unsupported AG-family device with empty counts,
 * support flags and built-in modules, 7680 of memory and a 256 receive buffer.
 */
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.Outputs;
using GaltaLio.Resources;

namespace GaltaLio.Domain.Device {
  public class ActiveTrack : AtDevice {
    public override DeviceType Type {
      get {
        return DeviceType.ActiveTrack; 
      }
    }

    public ActiveTrack() {
      Supported = false;
      Counts = new DeviceCounts();      
      // Matches accepts family 2 with five inputs and no HasPlatformCBasedModule. With the
      // ActiveTrack2 and ActiveTrackBP tests, exactly one of the three accepts any family-2,
      // five-input hardware.
      Properties = new DeviceProperties() {                      
        FamilyType = FamilyType.AG,                
        Support = new DeviceSupportedProperties()
        {                    
        },
        Hardware = new DeviceHardware() {
          MemorySize = 7680,
          Matches = hw => (hw.Family == 2 && hw.Inputs == 5 && !hw.HasPlatformCBasedModule),
          RecvBufferSize = 256,
          BuiltInModules = new DeviceModule[]{

          },
        },        
        LogoImageName = "None",
        BlankFileName = "None",
      };
    }
  }
}
