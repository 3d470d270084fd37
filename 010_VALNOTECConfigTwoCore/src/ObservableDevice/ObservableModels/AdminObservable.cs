/*
 * Admin user view model with its own icon; its display name is Name when non-blank, otherwise the
 * default name, without the base class's number prefix.
 */
using GaltaLio.Domain.Users;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
 public class AdminObservable : UserObservable
 {
  public override string IconResourceName { get { return "AccountTie"; } }

  public override string DisplayName
  {
   get
   {
    return string.IsNullOrEmpty(Name?.Trim()) ? GetDefaultName : Name;
   }
  }

  public AdminObservable(IUser user, int partitionsCount, bool isA1D8Ids) : base(user, partitionsCount, isA1D8Ids)
  {
  }
 }
}
