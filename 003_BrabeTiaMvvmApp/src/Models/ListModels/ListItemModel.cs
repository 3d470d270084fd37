/*
 * Base model for one list row. It carries text, info, an id, state flags and child items, and
 * raises MvvmCross change notifications. Visibility set on a parent spreads to every child in
 * Items. The constructor wires ChangeStateAction to call ChangeStateActionWithCaller with this
 * item, so subclasses invoke ChangeStateAction, and listeners that need the sender subscribe to
 * the other action.
 */
using System;
using System.Collections.Generic;
using MvvmCross.ViewModels;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class ListItemModel : MvxNotifyPropertyChanged, IExpandedVisibilityListItem
    {
        /// <summary>
        /// Subclasses invoke this when their value changes. The handler added in the constructor
        /// forwards the call, along with this item, to ChangeStateActionWithCaller.
        /// </summary>
        public Action ChangeStateAction { get; set; }

        public Action<ListItemModel> ChangeStateActionWithCaller { get; set; }

        private string _text = null;
        /// <summary>
        /// Text to display
        /// </summary>
        public string Text
        {
            get => _text;
            set => SetProperty(ref _text, value);
        }

        private string _info;
        public string Info
        {
            get => _info;
            set => SetProperty(ref _info, value);
        }

        public int Id { get; set; }

        public object ExtraData { get; set; }


        protected bool _isVisible;
        public virtual bool IsVisible
        {
            get => _isVisible;
            // Cascades the new value to every child, and through their setters to grandchildren.
            // Children are set even when this item's value did not change.
            set
            {
                SetProperty(ref _isVisible, value);
                if (Items != null)
                {
                    foreach (var item in Items)
                    {
                        item.IsVisible = value;
                    }
                }
            }
        }

        private bool _isVisibleExpanded;
        public bool IsVisibleExpanded
        {
            get => _isVisibleExpanded;
            set => SetProperty(ref _isVisibleExpanded, value);
        }


        private bool _isEnabled;
        public bool IsEnabled
        {
            get => _isEnabled;
            set => SetProperty(ref _isEnabled, value);
        }

        /// <summary>
        /// Starts visible, expanded, valid and enabled, with an empty child list. IsVisible is set
        /// before Items exists, so at this point the cascade finds Items null and does nothing.
        /// </summary>
        public ListItemModel()
        {
            IsVisibleExpanded = true;
            IsVisible = true;
            IsValid = true;
            IsEnabled = true;
            Items = new List<ListItemModel>();
            //Change state action
            ChangeStateAction += () => { ChangeStateActionWithCaller?.Invoke(this); };
        }

        //Items - only for "list" render
        private IList<ListItemModel> _items;
        public IList<ListItemModel> Items
        {
            get => _items;
            set => SetProperty(ref _items, value);
        }

        public virtual bool Validates => true;

        //Validation of setting
        private bool _isValid;
        public bool IsValid
        {
            get => _isValid;
            set => SetProperty(ref _isValid, value);
        }

        private ListItemModel _parent;
        public virtual ListItemModel Parent
        {
            get => _parent;
            set => SetProperty(ref _parent, value);
        }

        private bool _isWiredOnlySetting = false;
        public bool IsWiredOnlySetting
        {
            get => _isWiredOnlySetting;
            set => SetProperty(ref _isWiredOnlySetting, value);
        }

        private string _tooltip;
        public string Tooltip
        {
            get => _tooltip;
            set => SetProperty(ref _tooltip, value);
        }

        public virtual string ToSearchingString()
        {
            // Returns Text alone when Info is empty, and otherwise "Text (Info)", for example
            // "Volume (dB)". A null Text gives "" in the first case.
            return string.IsNullOrEmpty(Info) ? Text ?? "" : $"{Text} ({Info})";
        }

        public ListItemModel ShallowCopy()
        {
            // MemberwiseClone copies field references, so the clone shares Items, Parent,
            // ExtraData and the ChangeStateAction delegate with the original. That delegate still
            // passes the original item as the caller.
            return MemberwiseClone() as ListItemModel;
        }
    }
}
