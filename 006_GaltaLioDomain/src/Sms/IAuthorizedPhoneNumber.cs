/*
 * An authorized phone number as a settable string, plus read-only PhoneNumberText.
 */
namespace GaltaLio.Domain.Sms
{
    public interface IAuthorizedPhoneNumber
    {
        string PhoneNumberText { get; }

        string PhoneNumber { get; set; }
    }
}
