/*
 * Text entry limited to 12 characters, validated with Functions.IsDcCidCode, that keeps a last
 * good copy for restoring. SetAnyValue stores the text and then runs ValueChanged, which copies it
 * into LastProperValue; ValueRestored writes that copy back and publishes an alert snack bar.
 */
using BrabeTia.MvvmApp.Messages;
using GaltaLio.Factories;
using GaltaLio.Resources;
using GaltaLio.Utils;
using System;
using MvvmCross.Plugin.Messenger;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class SiaDc09EventKeyListItemModel : TextListItemModel
    {
        #region-- public --

        #region public properties
        public Action ValueRestored { get; set; }
        public Action ValueChanged { get; set; }
        public void SetAnyValue(string value)
        {
            // The base setter does not run the validator, so any text, valid or not, becomes the
            // new fallback.
            Value = value;
            ValueChanged?.Invoke();
        }
        public string LastProperValue { get; protected set; } = String.Empty;

        #endregion public properties

        #region-- construction --

        public SiaDc09EventKeyListItemModel(IMvxMessenger messenger) : base(12)
        {
            ValueRegexAction = Functions.IsDcCidCode;
            Hint = Resource.EnterCidCode;
            ValueRestored += new Action(delegate ()
            {
                Value = LastProperValue;
                messenger.Publish(new SnackBarMessage(this,
                    SnackBarMessageFactory.AlertMessage(
                        Functions.FormatTemplateWith(Resource.WrongCodePreviousRestored, Resource.WrongCidCodeInfo))));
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
