/*
 * Pairs a flag saying whether a code was correct with an authorization type.
 */
namespace GaltaLio.Models
{
    using GaltaLio.Domain.Connection;

    public class AccessToEmiFileResult
    {
        public bool IsCorrectCode { get; set; }

        public AuthorizationType AuthorizationType { get; set; }
    }
}
