using GaltaLio.Domain.Connection;
using GaltaLio.Interfaces;
using MvvmCross.ViewModels;
using System;

namespace GaltaLio.Models
{
    public abstract class ConnectionBase : MvxNotifyPropertyChanged, IGroupedModel, IConnection, ICloneable
    {
        private bool _isSelected;

        public Guid Id {get;set;}

        /// <summary>
        /// Type of the connection assigned by implementing class.
        /// </summary>
        public ConnectionType Type { get; protected set; }
        public string Name { get; set; }

        /// <summary>
        /// Specifies if the controller is selected for a command.
        /// </summary>
        public bool IsSelected
        {
            get => _isSelected;
            set => SetProperty(ref _isSelected, value);
        }
        public ModelGroup Group { get; set; }



        /// <summary>
        /// Each new connection gets a fresh Id; a clone overwrites it to keep the same identity.
        /// </summary>
        protected ConnectionBase()
        {
            Id = System.Guid.NewGuid();
        }

        public override bool Equals(object obj)
        {
            ConnectionBase otherItem = obj as ConnectionBase;
            if (otherItem == null)
            {
                return base.Equals(obj);
            }
            else
            {
                // Two connections are equal only when both the group id and the Id match, so Group
                // must be set on both sides or this throws.
                return (Group.GroupId == otherItem.Group.GroupId) && (Id == otherItem.Id);
            }
        }

        /// <summary>
        /// Hashing uses the Id, so two equal connections land in the same
        /// hash bucket.
        /// </summary>
        public override int GetHashCode()
        {
            return Id.GetHashCode();
        }

        public abstract object Clone();
    }
}
