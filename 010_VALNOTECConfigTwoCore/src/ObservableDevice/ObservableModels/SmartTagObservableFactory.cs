/*
 * Picks the observable type for a smart tag by its wireless device: a Stag30SmartTag device gets
 * the Stag30 observable, and any other device, including none, gets the plain SmartTagObservable.
 */
using GaltaLio.Domain.SmartTag;
using System.Collections.Generic;
using GaltaLio.Domain.Users;
using GaltaLio.Domain.WirelessDevices.SmartTags.Models;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels.Devices;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
 public class SmartTagObservableFactory
 {
  public static SmartTagObservable GetSmartTagObservable(ICollection<IUser> users, ISmartTag smartTag)
  {
   SmartTagObservable observable = null;
   if (smartTag.WirelessDevice is Stag30SmartTag)
   {
    observable = new Stag30SmartTagObservable(users, smartTag);
   }
   else
   {
    observable = new SmartTagObservable(users, smartTag);
   }
   return observable;
  }
 }
}
