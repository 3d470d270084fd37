using GaltaLio.Domain.Sms;
using GaltaLio.Resources;
using MvvmCross.ViewModels;

namespace VALNOTEC.Config.Two.Core.Models
{
    public class SmsForwardModel : MvxNotifyPropertyChanged, ISmsForward, IListItem
    {
        #region fields

        private string _sender;
        private string _recipient;

        #endregion

        #region properties

        /// <summary>
        /// Icon resources name corresponding to a resource file
        /// </summary>
        public string IconResourceName => "PhoneForward";

        /// <summary>
        /// Text that explains the Sender property in Statistic window
        /// </summary>
        public string SenderText => Resource.Sender;
        /// <summary>
        /// Sender
        /// </summary>
        public string Sender
        {
            get => _sender;
            set => SetProperty(ref _sender, value);
        }

        /// <summary>
        /// Text that explains the Recipient property in Statistic window
        /// </summary>
        public string RecipientText => Resource.Recipient;

        /// <summary>
        /// Recipient
        /// </summary>
        public string Recipient
        {
            get => _recipient;
            set => SetProperty(ref _recipient, value);
        }

        #endregion

        #region methods

        /// <summary>
        /// Returns values for search.
        /// </summary>
        /// <returns>formatted search string</returns>
        public object ToSearchString() => $"{SenderText}: {Sender}, {RecipientText}: {Recipient}";

        #endregion
    }
}
