/*
 * A nested group of checkable monitoring rows that keeps check, read-only and inactive flags in
 * step between a group and its descendants. Setting one of these on a group pushes it down
 * recursively to sub-groups and checkable rows. While that happens, _noActions makes
 * UpdateToggleText on this group return early. In the other direction, CreateSubItemsActions wires
 * every descendant to UpdateParentInfo, which walks up the Parent chain and recomputes each
 * group's checked flag and Selected caption from its visible descendants. GetAllCheckBoxes and
 * GetAllSubGroups flatten the tree for these computations.
 */
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Models;
using GaltaLio.Resources;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class MonitoringGroupListItemModel : GroupExpanderListItemModel, ICheckableListItem
    {
        public MonitoringGroupListItemModel()
        {
        }

        public MonitoringGroupListItemModel(CpxMonitoringEventModel monitoringEventModel)
            : base(monitoringEventModel)
        {
        }

        /// <summary>
        /// Shows the expander if any child is a sub-group, or if any checkable child row has
        /// IsVisibleExpanded set.
        /// </summary>
        public bool IsExpanderVisible =>
            Items.Any(e => e is MonitoringGroupListItemModel) ||
            Items.Any(e => e is CheckableListItemModel cl && cl.IsVisibleExpanded);

        #region Zastepowanie ListItemu

        #region implentacja ICheckableListItem

        public bool CheckedObservable
        {
            set
            {
                var diff = _checked != value;

                SetProperty(ref _checked, value);

                // Children are touched only on a real change, which also stops the recursion in
                // subtrees that already hold the value.
                if (diff)
                {
                    // Stays set while children change, so UpdateToggleText on this group returns
                    // early during the cascade. It is cleared before the caption is reset.
                    _noActions = true;

                    foreach (var subItem in Items.OfType<MonitoringGroupListItemModel>())
                        subItem.CheckedObservable = value;

                    foreach (var oItem in Items.OfType<CheckableListItemModel>())
                        oItem.CheckedObservable = value;

                    ChangeStateAction?.Invoke();


                    _noActions = false;
                    // A group checked or unchecked as a whole has no partial selection, so its
                    // caption is cleared.
                    ToggleButtonText = string.Empty;
                }
            }

            get => _checked;
        }

        public bool CheckedState
        {
            get => _checked;
            // Sets the field silently, with no cascade and no notification.
            set { _checked = value; }
        }

        public bool IsReadOnly
        {
            get => _isReadOnly;
            set
            {
                var diff = _isReadOnly != value;
                SetProperty(ref _isReadOnly, value);

                // Same cascade pattern as CheckedObservable, but nothing is invoked afterwards and
                // the caption is left alone.
                if (diff)
                {
                    _noActions = true;

                    foreach (var subItem in Items.OfType<MonitoringGroupListItemModel>())
                        subItem.IsReadOnly = value;

                    foreach (var oItem in Items.OfType<CheckableListItemModel>())
                        oItem.IsReadOnly = value;

                    _noActions = false;
                }
            }
        }

        public bool IsInactive
        {
            get => _isInactive;
            set
            {
                var diff = _isInactive != value;
                SetProperty(ref _isInactive, value);

                if (diff)
                {
                    _noActions = true;

                    foreach (var subItem in Items.OfType<MonitoringGroupListItemModel>())
                        subItem.IsInactive = value;

                    foreach (var oItem in Items.OfType<CheckableListItemModel>())
                        oItem.IsInactive = value;

                    _noActions = false;
                }
            }
        }

        public string ToggleButtonText
        {
            get => _toggleButtonText;
            set => SetProperty(ref _toggleButtonText, value);
        }

        #endregion

        /// <summary>
        /// Stores the flag without cascading to children and without invoking ChangeStateAction.
        /// </summary>
        public void SetCheckedWithNoActions(bool state)
        {
            SetProperty(ref _checked, state);
        }

        /// <summary>
        /// Depth first: checkable rows found inside sub-groups come first, then this group's direct
        /// checkable rows. Rows at every depth are included.
        /// </summary>
        public IList<CheckableListItemModel> GetAllCheckBoxes()
        {
            var results = new List<CheckableListItemModel>();

            foreach (var subItem in Items.OfType<MonitoringGroupListItemModel>())
            {
                var subL = subItem.GetAllCheckBoxes();
                results.AddRange(subL);
            }

            var checkBoxes = Items.OfType<CheckableListItemModel>();
            results.AddRange(checkBoxes);

            return results;
        }

        public IList<MonitoringGroupListItemModel> GetAllSubGroups()
        {
            var results = new List<MonitoringGroupListItemModel>();

            foreach (var subItem in Items.OfType<MonitoringGroupListItemModel>())
            {
                var subL = subItem.GetAllSubGroups();
                results.AddRange(subL);
            }

            // Direct sub-groups are appended after their own descendants, so deeper groups come
            // before shallower ones. This group itself is not included.
            results.AddRange(Items.OfType<MonitoringGroupListItemModel>());
            return results;
        }

        public void UpdateToggleText()
        {
            if (_noActions)
                return;

            // Only rows and groups with IsVisibleExpanded count toward the state.
            var cBoxes = GetAllCheckBoxes().Where(c => c.IsVisibleExpanded).ToList();
            var anyBoxChecked = cBoxes.Any(c => c.CheckedObservable);
            var allBoxesChecked = cBoxes.All(c => c.CheckedObservable);

            var subGs = GetAllSubGroups().Where(g => g.IsVisibleExpanded).ToList();
            var anyGroupChecked = subGs.Any(c => c.CheckedObservable);
            var allGroupsChecked = subGs.All(c => c.CheckedObservable);

            // When a group has both sub-groups and checkable rows, the checkbox block runs second
            // and overwrites the sub-group result. Example: with 2 of 3 sub-groups checked but
            // every visible checkbox checked, the caption ends up empty and the group checked.
            if (subGs.Any())
            {
                _checked = anyGroupChecked;
                // Selected appears only for a partial selection, where some but not all items are
                // checked.
                ToggleButtonText = anyGroupChecked && !allGroupsChecked ? Resource.Selected : string.Empty;
            }

            if (cBoxes.Any())
            {
                _checked = anyBoxChecked;
                ToggleButtonText = anyBoxChecked && !allBoxesChecked ? Resource.Selected : string.Empty;
            }

            // _checked was written directly above, so these notifications are what inform
            // bindings.
            RaisePropertyChanged(() => ToggleButtonText);
            RaisePropertyChanged(() => CheckedObservable);
        }

        public void CreateSubItemsActions()
        {
            var subGs = GetAllSubGroups();
            var cBoxes = GetAllCheckBoxes();

            foreach (var item in subGs)
                item.ChangeStateActionWithCaller = UpdateParentInfo;

            foreach (var item in cBoxes)
                item.ChangeStateActionWithCaller = UpdateParentInfo;
        }

        #endregion

        #region Private methods

        private void UpdateParentInfo(ListItemModel sender)
        {
            // Walks upward: each parent group recomputes, then becomes the sender for the next
            // level. Example: a checkbox in sub-group A of root R updates A, then R, and R, having
            // no group parent, updates itself once more.
            if (sender != null)
            {
                if (sender.Parent is MonitoringGroupListItemModel parentGroup)
                {
                    parentGroup.UpdateToggleText();
                    UpdateParentInfo(parentGroup);
                }
                else if (sender is MonitoringGroupListItemModel senderGroup)
                {
                    senderGroup.UpdateToggleText();
                }
            }
        }

        #endregion

        #region Fields

        private bool _noActions;
        protected bool _checked;
        protected bool _isReadOnly;
        protected bool _isInactive;
        private string _toggleButtonText;

        #endregion
    }
}
