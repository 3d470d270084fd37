/*
 * Holds the input shared by the read, write and firmware update inputs: a cancellation token,
 * feedback callbacks and a first-attempt flag.
 */
namespace GaltaLio.Models
{
    using System.Threading;

    public class ConnectionInputModel
    {
        public CancellationToken Token { get; set; }

        public ConnectionFeedbackModel ConnectionFeedback { get; set; }

        public bool IsFirstTryConnection { get; set; }
    }    
}
