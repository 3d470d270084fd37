/*
 * Observable for a smart tag that can be assigned to a user, listed under group 4 with the smart
 * tag group title; Clone hands this instance to the smart tag factory to build the copy.
 */
using GaltaLio.Domain.SmartTag;
using GaltaLio.Domain.Users;
using GaltaLio.Factories;
using System.Collections.Generic;
using GaltaLio.Models;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.ViewModels;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
 public class SmartTagObservable : UserAssignableDeviceObservable, ISmartTag
 {
  public override ModelGroup Group { get; set; } = new ModelGroup
  {
   GroupId = 4,
   GroupTitle = Functions.EnumDescriptionToString(GroupType.SmartTag)
  };

  public SmartTagObservable(ICollection<IUser> users, ISmartTag smartTag) : base(smartTag, users)
  {
  }

  public override object Clone()
  {
    return SmartTagFactory.GetSmartTag(this);
  }
 }
}
