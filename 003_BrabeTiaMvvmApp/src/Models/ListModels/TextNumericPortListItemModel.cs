/*
 * Digit-only text entry for a port number whose ValueRestored handler only publishes an alert
 * snack bar and leaves the value as it is.
 */
using GaltaLio.Factories;
using BrabeTia.MvvmApp.Messages;
using GaltaLio.Resources;
using GaltaLio.Utils;
using System;
using MvvmCross.Plugin.Messenger;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class TextNumericPortListItemModel : TextNumericListItemModel
    {
        #region properties
        public Action ValueRestored { get; set; }
        /// <summary>
        /// 0 to 65535 is the full range of a 16-bit port number; the digit check in Validates does
        /// not apply this range.
        /// </summary>
        public int MaxValue { get => 65535; }
        public int MinValue { get => 0; }

        #endregion properties

        #region-- public --

        #region-- construction --

        public TextNumericPortListItemModel(int maxLenght, IMvxMessenger messenger) : base(maxLenght)
        {
            ValueRegexAction = Functions.IsOnlyDigits;
            ValueRestored += new Action(delegate ()
            {
                messenger.Publish(new SnackBarMessage(this,
                    SnackBarMessageFactory.AlertMessage(Resource.WrongPortPreviousRestored)));
            });
        }

        #endregion construction

        #endregion public
    }
}
