/*
 * Editable view model for a user: id, name, category, code and per-partition arm and disarm
 * rights. The constructor copies a domain user and gives id 0 default access to all partitions.
 * Rights live in a dictionary of bit flags that the setter methods change in place, raising the
 * Partitions notification themselves. Display text depends on the id and on the isA1D8UserIds
 * flag.
 */
using MvvmCross.ViewModels;
using System.Collections.Generic;
using GaltaLio.Domain.Users;
using VALNOTEC.Config.Two.Core.Models;
using System.Linq;
using GaltaLio.Domain.Partitions;
using GaltaLio.Factories;
using VALNOTEC.Config.Two.Core.Models.ListModels;
using GaltaLio.Utils;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
 public class UserObservable : MvxNotifyPropertyChanged, IUser, IListItem, IPartitionDisplayer
 {
  private readonly bool isA1D8UserIds;

  private byte _id;

  public byte Id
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

  private string _name;

  public string Name
  {
   get
   {
    return _name;
   }
   set
   {
    SetProperty(ref _name, value);
    // DisplayName derives from Name, so its change is raised here as well.
    RaisePropertyChanged(() => DisplayName);
   }
  }

  private IList<ListItemPartitionModel> _partitionInfo;

  public IList<ListItemPartitionModel> PartitionInfo
  {
   get
   {
    return _partitionInfo;
   }
   set
   {
    SetProperty(ref _partitionInfo, value);
   }
  }

  private bool _displayCategory;

  public bool DisplayCategory
  {
   get
   {
    return _displayCategory;
   }
   set
   {
    SetProperty(ref _displayCategory, value);
    // The name takes one row when the category is shown and two when it is hidden.
    NameRowSpan = value ? 1 : 2;
   }
  }

  private int _nameRowSpan = 1;

  public int NameRowSpan
  {
   get
   {
    return _nameRowSpan;
   }
   set
   {
    SetProperty(ref _nameRowSpan, value);
   }
  }

  public virtual string IconResourceName => "Account";

  public virtual string DisplayName
  {
   get
   {
    // Example: id 3 named "Front" shows "3. Front", and a blank name shows "3. " plus the default
    // name; admin shows only the name, unassigned a fixed label.
    if (Id == UserFactory.AdminUserId)
    {
     return string.IsNullOrEmpty(Name?.Trim()) ? GetDefaultName : Name;
    }
    if (Id == UserFactory.UnassignedUserId)
    {
     return GaltaLio.Resources.Resource.UserUnassigned;
    }
    return $"{Id}. {(string.IsNullOrEmpty(Name?.Trim()) ? GetDefaultName : Name)}";
   }
  }

  public string GetDefaultName
  {
   get
   {
    // Without the flag, admin and unassigned ids get fixed labels; with it, every id uses the
    // numbered template, admin included.
    if (!isA1D8UserIds)
    {
     return Id == UserFactory.AdminUserId ? GaltaLio.Resources.Resource.Admin : Id == UserFactory.UnassignedUserId ? GaltaLio.Resources.Resource.UserUnassigned : string.Format(GaltaLio.Resources.Resource.UserDefaultNameTemplate, UserId);
    }

    return string.Format(GaltaLio.Resources.Resource.UserDefaultNameTemplate, UserId);
   }
  }

  private string UserId => isA1D8UserIds ? Id.ToA1A8Standard() : Id.ToString();

  private UserCategoryType _category;

  public UserCategoryType Category
  {
   get
   {
    return _category;
   }
   set
   {
    SetProperty(ref _category, value);
   }
  }

  private string _code;

  public string Code
  {
   get
   {
    return _code;
   }
   set
   {
    SetProperty(ref _code, value);
   }
  }

  /// <summary>
  /// False only when Code equals string.Empty.
  /// </summary>
  public bool IsActive => Code != string.Empty;

  private IDictionary<int, byte> _partitions;

  public bool GetPartitionArmAccess(int number)
  {
    // The number must already be a key, or the dictionary indexer throws; a set Arm bit means
    // access.
    return (_partitions[number] & PartitionsAccess.Arm) > 0;
  }

  public bool GetPartitionDisarmAccess(int number)
  {
   // A NoDisarm category denies disarming even when the bit is set.
   return (_partitions[number] & PartitionsAccess.Disarm) > 0
          && this._category != UserCategoryType.NoDisarm;
  }

  public void SetPartitionArmAccess(int number, bool value)
  {
   // A missing partition starts with no rights before its bit is changed.
   if (!Partitions.ContainsKey(number))
   {
    _partitions[number] = 0;
   }

   if (value)
   {
    _partitions[number] |= PartitionsAccess.Arm;
   }
   else
   {
    _partitions[number] &= (byte)~PartitionsAccess.Arm;
   }

   // The dictionary is changed in place, which SetProperty cannot detect, so the notification is
   // raised by hand.
   RaisePropertyChanged(() => Partitions);
  }

  public void SetPartitionDisarmAccess(int number, bool value)
  {
   if (!Partitions.ContainsKey(number))
   {
    _partitions[number] = 0;
   }

   // For a NoDisarm user the bit is always cleared, whatever value is passed.
   if (value && this._category != UserCategoryType.NoDisarm)
   {
    _partitions[number] |= PartitionsAccess.Disarm;
   }
   else
   {
    _partitions[number] &= (byte)~PartitionsAccess.Disarm;
   }
 
   RaisePropertyChanged(() => Partitions);
  }
  /// <summary>
  /// Key = PartitionNumber, starting from 0, value = arm, disarm bit
  /// </summary>
  public IDictionary<int, byte> Partitions
  {
   get
   {
    return _partitions;
   }
   set
   {
    SetProperty(ref _partitions, value);
   }
  }

  public UserObservable(IUser user, int partitionsCount, bool a1d8UserIds)
  {
   Id = user.Id;
   Name = user.Name.StringClone();
   Category = user.Category;
   Code = user.Code.StringClone();
   // Id is a byte, so only id 0 takes this branch and gets admin access for partitionsCount
   // partitions; others get a copy of their own map, so edits here leave the source user's
   // dictionary untouched.
   Partitions = user.Id <= 0 ?
    PartitionsAccess.GetAdminPartitionsAccess(partitionsCount) :
    new Dictionary<int, byte>(user.Partitions);
   DisplayCategory = true;
   isA1D8UserIds = a1d8UserIds;
  }

  public override string ToString()
  {
   return DisplayName;
  }

  public override bool Equals(object obj)
  {
   if (!(obj is IUser otherUser))
   {
    return false;
   }

   // Equality covers id, category, code and name, not partition rights.
   return otherUser.Id == this.Id && otherUser.Category == this.Category &&
          otherUser.Code == this.Code && otherUser.Name == this.Name;
  }

  public override int GetHashCode()
  {
   return base.GetHashCode();
  }

  private static readonly UserObservable _unassignedUser = new UserObservable(UserFactory.GetUnassignedUser(), 0, false);

  /// <summary>
  /// Returns one shared instance, so changes made to it are seen by every caller.
  /// </summary>
  public static UserObservable GetUnassignedUser()
  {
   return _unassignedUser;
  }

  public object Clone()
  {
   return UserFactory.GetUser(this);
  }

  public string GetUpdatedCode(int newLength)
  {
   // Pads with '0' or cuts to fit: "12" at length 4 gives "1200", and "123456" gives "1234".
   var currentLength = Code.Length;
   if (currentLength < newLength)
   {
    return Code.PadRight(newLength, '0');
   }
   if (currentLength > newLength)
   {
    return Code.Substring(0, newLength);
   }
   return Code.StringClone();
  } 
 }
}
