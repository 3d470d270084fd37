/*
 * Text entry that remembers a last good value and can fall back to it. ValueChanged copies the raw
 * stored text into LastProperValue; ValueRestored writes that copy back into Value and publishes
 * an alert snack bar.
 */
using BrabeTia.MvvmApp.Messages;
using GaltaLio.Factories;
using GaltaLio.Resources;
using System;
using MvvmCross.Plugin.Messenger;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class ProfileOperatorTextListItemModel : TextListItemModel
    {
        #region-- public --

        #region public properties
        public Action ValueRestored { get; set; }
        public Action ValueChanged { get; set; }
        public string LastProperValue { get; protected set; } = String.Empty;

        #endregion public properties

        #region-- construction --

        public ProfileOperatorTextListItemModel(int maxLength, IMvxMessenger messenger) : base(maxLength)
        {
            ValueRestored += new Action(delegate ()
            {
                // If ValueChanged never ran, LastProperValue is still empty, so a restore clears
                // the entry.
                Value = LastProperValue;
                messenger.Publish(new SnackBarMessage(this,
                    SnackBarMessageFactory.AlertMessage(Resource.WrongCodePreviousRestored)));
            });
            ValueChanged += new Action(delegate ()
            {
                LastProperValue = _value;
            });
        }

        #endregion construction

        #endregion public
    }
}
