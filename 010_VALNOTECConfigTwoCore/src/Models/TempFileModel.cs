/*
 * Holds serialized file bytes alongside a settable list of integer numbers.
 */
using System.Collections.Generic;

namespace VALNOTEC.Config.Two.Core.Models
{
    public class TempFileModel
    {
        public byte[] SerializedEmiFile { get; set; }

        public List<int> NotSetAcnNumbers { get; set; }
    }
}
