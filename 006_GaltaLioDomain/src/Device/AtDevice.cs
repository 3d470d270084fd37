/*
 * Base for the AT devices that builds output names from an output's Id plus one.
 */
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.Outputs;
using GaltaLio.Resources;

namespace GaltaLio.Domain.Device
{
  public abstract class AtDevice : Device, IOutputFormattingDevice {
    protected AtDevice() {

    }

    public virtual string FormatOutputName(IOutput output) {
      // If output is null, the sum is null and ?? gives 1, so both methods return OUT1 for a null
      // output or Id 0.
      return string.Format(Resource.OutputDefaultNameTemplate, string.Format("OUT{0}", output?.Id + 1 ?? 1));
    }

    public virtual string FormatOutputNameShort(IOutput output) {
      return string.Format("OUT{0}", output?.Id + 1 ?? 1);
    }
  }
}
