/*
 * Base observable for wireless devices that can be assigned to a user. The constructor copies the
 * device id and wireless device and resolves the assigned user against the supplied user list,
 * falling back to an unassigned placeholder. Section values added through AddOrUpdateSection keep
 * at most one entry per section type.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.Users;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Factories;
using System;
using System.Linq;
using GaltaLio.Interfaces;
using GaltaLio.Models;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Models;
using MvvmCross.ViewModels;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
 public abstract class UserAssignableDeviceObservable : MvxNotifyPropertyChanged, IListItem, IGroupedModel
 {
  private WirelessDevice _wirelessDevice;

  public WirelessDevice WirelessDevice
  {
   get
   {
    return _wirelessDevice;
   }
   set
   {
    SetProperty(ref _wirelessDevice, value);
   }
  }

  private uint _id;

  public uint Id
  {
   get
   {
    return _id;
   }
   set
   {
    SetProperty(ref _id, value);
   }
  }

  private IUser _user;

  public IUser User
  {
   get
   {
    return _user;
   }
   set
   {
    SetProperty(ref _user, value);
   }
  }

  public string IconResourceName => WirelessDevice != null ? WirelessDevice.IconResourceName : "NoneIcon";

  public virtual ModelGroup Group { get; set; }

  public override string ToString()
  {
   // Output reads "serial: device", and for an assigned user adds " (Admin)" for id 0 or the
   // default-name template with the id for other users.
   string sn = WirelessDevice.SerialNumber.WirelessDeviceSerialNumberToString(false);
   string user = string.Empty;

   if (User.Id != UserFactory.UnassignedUserId)
   {
    user = User.Id == 0 ? $" ({GaltaLio.Resources.Resource.Admin})" : $" ({string.Format(GaltaLio.Resources.Resource.UserDefaultNameTemplate, User.Id)})";
   }

   return $"{sn}: {WirelessDevice}{user}";
  }

  public ICollection<SectionValue> SnapLSections { get; set; } = new List<SectionValue>();

  public abstract object Clone();

  public UserAssignableDeviceObservable(IUserAssignableWirelessDevice device, ICollection<IUser> users)
  {
   SnapLSections = new List<SectionValue>();
   var unassignedUser = new UserObservable(UserFactory.GetUnassignedUser(), 0, false);
   Id = device.Id;
   // No user, or the unassigned id, gives a fresh unassigned placeholder; any other id must match
   // exactly one entry in users, otherwise Single throws.
   User = device.User == null ? unassignedUser : 
    device.User.Id != UserFactory.UnassignedUserId ? users.Single(e => e.Id == device.User.Id) :
    unassignedUser;
   WirelessDevice = device.WirelessDevice;
  }

  public void AddOrUpdateSection(SectionValue section)
  {
   if (SnapLSections.Any(s => s.Type == section.Type))
   {
    // Copies into the existing entry instead of replacing it, so anything holding that entry sees
    // the new values.
    SnapLSections.First(s => s.Type == section.Type).CopyFrom(section);
   }
   else
   {
    SnapLSections.Add(section);
   }
  }
 }
}
