using GaltaLio.Domain.Profile;

namespace GaltaLio.Services
{
  /// <summary>
  /// Chooses the next free custom profile slot.
  /// </summary>
  public interface IConnectionChannelProfileService
  {
    byte GetFirstIndex();
  }
}
