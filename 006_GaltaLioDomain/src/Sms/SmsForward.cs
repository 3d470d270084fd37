/*
 * Holds the sender and recipient of a forwarded SMS as settable strings.
 */
using GaltaLio.Domain.Emi;

namespace GaltaLio.Domain.Sms
{
	public class SmsForward : ISmsForward
	{
		public string Sender
		{
			get;
			set;
		}

		public string Recipient
		{
			get;
			set;
		}
	}
}
