/*
 * An SMS forwarding rule as a sender string and a recipient string.
 */
namespace GaltaLio.Domain.Sms
{
    public interface ISmsForward
    {
        string Sender { get; set; }

        string Recipient { get; set; }
    }
}
