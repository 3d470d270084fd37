/*
 * An issue report made of a sender, a message text and file attachments.
 */
namespace GaltaLio.Models
{
    using System.Collections.Generic;

    public class ReportIssue
    {
        public string Sender { get; set; }

        public string Message { get; set; }

        public ICollection<Attachment> Attachments { get; set; }
    }
}
