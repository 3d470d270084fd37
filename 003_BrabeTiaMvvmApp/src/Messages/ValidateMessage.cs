/*
 * Messenger payload reporting validation results: a collection of error texts and a dictionary
 * keyed by list items, each mapped to a BaseViewModel.
 */
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;
using MvvmCross.Plugin.Messenger;
using System.Collections.Generic;

namespace BrabeTia.MvvmApp.Messages
{
    public class ValidateMessage : MvxMessage
    {
        #region-- public --

        #region-- public properties --

        public ICollection<string> ErrorMessages { get; }
        /// <summary>
        /// Keys are list item instances, and IDictionary keys are unique, so one item cannot map to
        /// two view models.
        /// </summary>
        public IDictionary<ListItemModel, BaseViewModel> ErrorFields { get; }

        #endregion public properties

        #region-- construction --

        public ValidateMessage(object sender,
            ICollection<string> errorMessages, IDictionary<ListItemModel, BaseViewModel> errorFields) : base(sender)
        {
            ErrorMessages = errorMessages;
            ErrorFields = errorFields;
        }

        #endregion construction

        #endregion public
    }
}
