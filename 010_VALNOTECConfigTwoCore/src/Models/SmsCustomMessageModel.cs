/*
 * Holds one editable custom SMS text as a bindable list item; changing Message raises
 * property-changed, and both ToString and ToSearchString return that text.
 */
using GaltaLio.Domain.Sms;
using GaltaLio.Resources;
using MvvmCross.ViewModels;

namespace VALNOTEC.Config.Two.Core.Models
{
    public class SmsCustomMessageModel : MvxNotifyPropertyChanged, ISmsCustomMessage, IListItem
    {
        #region fields

        private string _message;

        #endregion

        #region properties

        /// <summary>
        /// Icon resources name corresponding to a resource file
        /// </summary>
        public string IconResourceName => "MessageTextOutline";

        /// <summary>
        /// Text of the custom message
        /// </summary>
        public string Message
        {
            get => _message;
            set => SetProperty(ref _message, value);
        }

        #endregion

        #region override methods

        /// <summary>
        /// A null Message yields an empty string, so list display and search never receive null.
        /// </summary>
        public override string ToString() => Message ?? string.Empty;
        public string ToSearchString() => Message ?? string.Empty;

        #endregion
    }
}
