/*
 * Runs form validation by publishing a ValidateMessage whose lists handlers fill, for example
 * through AddIfWrong. ValidateFields then logs the errors, records the first failing field and its
 * view model in static state, raises ValidationFailed and shows an alert snack bar. A second alert
 * is added when that field has IDataErrorInfo text. SkipNextErrorInfo and LastSkippedAction link
 * one run to the next: after the detailed message is shown, the next successful run invokes the
 * pending action and clears it. The FieldValidates helpers treat hidden fields as valid.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Text;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Factories;
using GaltaLio.Resources;
using GaltaLio.Utils;
using MvvmCross.Navigation;
using MvvmCross.Plugin.Messenger;
using NLog;
using MvvmCross;
using MvvmCross.ViewModels;

namespace BrabeTia.MvvmApp.Utils
{
    public static class ValidatorAssistant
    {
        public static BaseViewModel FirstWrongModel
        {
            get;
            private set;
        }

        public static ListItemModel FirstWrongField
        {
            get;
            private set;
        }

        public static event Action ValidationFailed;

        public static Func<object, bool> FocusedOnSavingItem;

        public static bool SkipNextErrorInfo { get; set; }
        public static Action LastSkippedAction { get; set; }

        public static void AddIfWrong(this ValidateMessage message, TextListItemModel model, string field,
            BaseViewModel baseModel = null)
        {
            // Hidden fields are never reported. The error line has the form "field : text", so
            // field Port with text abc gives "Port : abc".
            if (!model.Validates && model.IsVisible)
            {
                message.ErrorMessages.Add(field + " : " + model.Text);
                message.ErrorFields.Add(model, baseModel);
            }
        }

        public static void AddIfWrong(this ValidateMessage message, PasswordTextListItemModel model, string field,
            BaseViewModel baseModel = null)
        {
            if (!model.Validates && model.IsVisible)
            {
                message.ErrorMessages.Add(field + " : " + model.Text);
                message.ErrorFields.Add(model, baseModel);
            }
        }

        public static bool FieldValidates(this PasswordTextListItemModel model)
        {
            if (!model.IsVisible) return true;

            return model.Validates;
        }

        public static bool FieldValidates(this TextListItemModel model)
        {
            if (!model.IsVisible) return true;

            return model.Validates;
        }

        /// <summary>
        /// Fields of other types are ignored and count as valid. Every field is checked even after
        /// a failure, and an empty argument list gives true.
        /// </summary>
        public static bool AllFieldsValidates(params ListItemModel[] fields)
        {
            var result = true;
            foreach (var field in fields)
                if (field is TextListItemModel)
                    result &= FieldValidates((TextListItemModel) field);
                else if (field is PasswordTextListItemModel)
                    result &= FieldValidates((PasswordTextListItemModel) field);

            return result;
        }

        public static bool ValidateFields(object sender, IMvxMessenger messenger, IMvxNavigationService navigator)
        {
            // Cleared first, so that a successful run leaves nothing from an earlier failure.
            FirstWrongModel = null;
            FirstWrongField = null;
            var errorMessages = new List<string>();
            var errorFields = new Dictionary<ListItemModel, BaseViewModel>();

            //wysylamy sygnal
            messenger.Publish(new ValidateMessage(sender, errorMessages, errorFields));

            //jesli nie bylo bledow to konczymy
            if (errorMessages.Count + errorFields.Count == 0)
            {
                // A success after a run that showed the detailed message runs the deferred action
                // once, then clears both the flag and the action.
                if (SkipNextErrorInfo)
                {
                    SkipNextErrorInfo = false;
                    LastSkippedAction?.Invoke();
                    LastSkippedAction = null;
                }
                return true;
            }

            var msgSb = new StringBuilder();
            foreach (var item in errorMessages)
                msgSb.Append(string.Join(" ", "* ", item, Environment.NewLine));
            LogManager.GetCurrentClassLogger().Error(msgSb);

            // The first wrong model and field, and the ValidationFailed event, are set only when a
            // navigator is passed and at least one field was reported. Messages without fields
            // still produce the snack bar.
            if (navigator != null && errorFields.Count > 0)
            {
                // Keys and values are taken from the same dictionary, so the field and its view
                // model belong to the same entry.
                var errorBase = errorFields.Values.First();
                var errorField = errorFields.Keys.First();
                FirstWrongModel = errorBase;
                FirstWrongField = errorField;

                ValidationFailed?.Invoke();
            }

            //wyswietlenie komunikatu
            var defaultMessage = Functions.FormatTemplateWith(Resource.ValidationErrorMessage, errorMessages.Count);
            // The count put into the template is the number of error messages, not the number of
            // fields.
            var completeMessage = string.Join(Environment.NewLine, defaultMessage, Resource.ErrorFieldSelected);
            messenger.Publish(new SnackBarMessage(sender, SnackBarMessageFactory.AlertMessage(completeMessage)));

            //czasami wyswietlam tez szczegolowy komunikat ze wzgledow technicznych
            var warn = FirstWrongField as IDataErrorInfo;
            // FirstWrongField is null when no navigator was passed, so this second alert only
            // appears when the step above ran and the field reports a non-empty Error.
            if (warn != null && !string.IsNullOrEmpty(warn.Error))
            {
                SkipNextErrorInfo = true;
                var extMessage = warn.Error;
                messenger.Publish(new SnackBarMessage(sender, SnackBarMessageFactory.AlertMessage(extMessage)));
            }

            // Any reported error makes the run fail, whether or not a field was recorded.
            return false;
        }
    }
}
