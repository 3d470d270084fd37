/*
 * List item for one authorized phone number, with a fixed icon name and a localized label.
 * PhoneNumber raises change notifications, and ToSearchString joins the label and the number with
 * a colon.
 */
using GaltaLio.Domain.Sms;
using MvvmCross.ViewModels;
using GaltaLio.Resources;

namespace VALNOTEC.Config.Two.Core.Models
{
    public class AuthorizedPhoneNumberModel : MvxNotifyPropertyChanged, IAuthorizedPhoneNumber, IListItem
    {
        public string IconResourceName => "PhoneIncoming";

        public string PhoneNumberText => Resource.PhoneNumber;

        private string _phoneNumber;
        public string PhoneNumber
        {
            get => _phoneNumber;
            set => SetProperty(ref _phoneNumber, value);
        }

        public object ToSearchString()
        {
            return PhoneNumberText + ": " + PhoneNumber;
        }
    }
}
