/*
 * An expandable group row whose children are shown or hidden together. IsExpanded and IsVisible
 * both push their value to each child whose IsVisibleExpanded is set, and hide the other children.
 * ExpandCommand toggles IsExpanded. A row built without a monitoring event model counts as a
 * group.
 */
using System.Windows.Input;
using GaltaLio.Models;
using MvvmCross.Commands;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class GroupExpanderListItemModel : ListItemModel, IExpandingModel
    {
        public GroupExpanderListItemModel()
        {
            _expandCommand = new MvxCommand(Expand);

            // New rows start with IsVisibleExpanded set, so a parent's expand or visibility change
            // reaches them.
            IsVisibleExpanded = true;
        }

        public GroupExpanderListItemModel(CpxMonitoringEventModel monitoringEventModel)
            : this()
        {
            MonitoringEventModel = monitoringEventModel;
        }

        public bool IsExpanded
        {
            get => _isExpanded;
            set
            {
                SetProperty(ref _isExpanded, value);

                // Children with IsVisibleExpanded false are hidden on both expand and collapse.
                foreach (var e in Items)
                    e.IsVisible = e.IsVisibleExpanded ? value : false;
            }
        }

        public override bool IsVisible
        {
            get => _isVisible;
            set
            {
                SetProperty(ref _isVisible, value);
                if (Items != null)
                {
                    foreach (var e in Items)
                        e.IsVisible = e.IsVisibleExpanded ? value : false;
                }
            }
        }


        public string ExtraInfoRight
        {
            get => _extraInfoRight;
            set => SetProperty(ref _extraInfoRight, value);
        }

        public ICommand ExpandCommand => _expandCommand;

        public CpxMonitoringEventModel MonitoringEventModel { get; }

        /// <summary>
        /// Only the parameterless constructor leaves MonitoringEventModel null. Passing null to the
        /// other constructor also yields a group.
        /// </summary>
        public bool IsGroup => MonitoringEventModel == null;

        private void Expand()
        {
            IsExpanded = !IsExpanded;
        }

        private bool _isExpanded;
        private string _extraInfoRight;
        private readonly MvxCommand _expandCommand;
    }
}
