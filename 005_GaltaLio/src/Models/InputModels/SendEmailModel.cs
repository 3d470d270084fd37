using System.Collections.Generic;

namespace GaltaLio.Models.InputModels
{
    /// <summary>
    /// Plain input for sending one e-mail. Every field is settable and none is filled by default,
    /// so Attachments may be null.
    /// </summary>
    public class SendEmailModel
    {
        /// <summary>
        /// Recipient of e-mail
        /// </summary>
        public string Recipient { get; set; }

        /// <summary>
        /// Subject of e-mail
        /// </summary>
        public string Subject { get; set; }

        /// <summary>
        /// Context of the message
        /// </summary>
        public string Text { get; set; }

        /// <summary>
        /// Collection of attachments to be included in the e-mail
        /// </summary>
        public ICollection<Attachment> Attachments { get; set; }
    }
}
