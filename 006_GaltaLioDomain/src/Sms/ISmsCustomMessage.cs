/*
 * Holds the text of a custom SMS message, readable and settable.
 */
namespace GaltaLio.Domain.Sms
{
	public interface ISmsCustomMessage
	{
		string Message { get; set; }
	}
}
