/*
 * A radio button item: checking it unchecks each peer in OthersRadioButtons, and a hidden button
 * always reads as unchecked.
 */
using System.Collections.Generic;
using System.Windows.Input;
using MvvmCross.Commands;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class RadioButtonItemModel : ListItemModel
    {
        private bool _checked;

        public bool Checked
        {
            // Reads false while hidden without clearing the stored flag, so the button shows as
            // checked again once it is visible.
            get => IsVisible && _checked;
            set
            {
                // The change is captured before SetProperty stores it, so ChangeStateAction fires
                // only on a real change. Peers are cleared whenever value is true, even if this
                // button was already checked.
                var changeState = _checked != value;
                SetProperty(ref _checked, value);
                if (value)
                {
                    foreach (var others in OthersRadioButtons)
                    {
                        others.Checked = false;
                    }
                }

                if (changeState)
                {
                    ChangeStateAction?.Invoke();
                }
            }
        }

        public override bool IsVisible
        {
            get => base.IsVisible;
            set
            {
                base.IsVisible = value;
                // Checked depends on IsVisible, so its binding is refreshed on every visibility
                // change.
                RaisePropertyChanged(() => Checked);
            }
        }

        public ICollection<RadioButtonItemModel> OthersRadioButtons { get; set; }

        public ICommand CheckedCommand { get; }

        public RadioButtonItemModel()
        {
            OthersRadioButtons = new List<RadioButtonItemModel>();
            CheckedCommand = new MvxCommand(() => { Checked = true; });
        }
    }
}
