/*
 * Sends a single e-mail described by a SendEmailModel.
 */
using GaltaLio.Models.InputModels;

namespace GaltaLio.Services
{
    public interface IEmailService
    {
        void SendMail(SendEmailModel model);
    }
}
