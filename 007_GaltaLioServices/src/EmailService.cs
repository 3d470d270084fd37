/*
 * Builds a mail message from a SendEmailModel, attaching each supplied file from its bytes, and
 * sends it synchronously through an SMTP client set up with a fixed sender account, port 587 and
 * SSL.
 */
using GaltaLio.Models.InputModels;
using System.IO;
using System.Net;
using System.Net.Mail;

namespace GaltaLio.Services
{
    public class EmailService : IEmailService
    {
        public int MyProperty { get; set; }

        public void SendMail(SendEmailModel model)
        {
            MyProperty = 1;
            using (var mail = new MailMessage())
            {
                mail.From = new MailAddress("config.sender@mail.example", "Config Tool Mailer");
                mail.To.Add(model.Recipient);
                mail.Subject = model.Subject;
                // A null attachment list sends the mail without attachments; each entry's bytes
                // are wrapped in a memory stream named by its file name.
                if(model.Attachments != null)
                {
                    foreach (var att in model.Attachments)
                    {
                        var attachment = new Attachment(new MemoryStream(att.Data), att.FileName);
                        mail.Attachments.Add(attachment);
                    }
                }
                mail.Body = model.Text;

                var client = GetSmtpClient();
                client.Send(mail);
            }
        }

        /// <summary>
        /// A new client is built for every send; a Timeout of 20000 ms makes a send that waits
        /// longer than 20 seconds throw.
        /// </summary>
        private SmtpClient GetSmtpClient()
        {
            return new SmtpClient
            {
                UseDefaultCredentials = false,
                Host = "smtp.gmail.com",
                Port = 587,
                EnableSsl = true,
                DeliveryMethod = SmtpDeliveryMethod.Network,
                Timeout = 20000,
                Credentials = new NetworkCredential("config.sender@mail.example", "<SMTP_PASSWORD>")
            };
        }
    }
}
