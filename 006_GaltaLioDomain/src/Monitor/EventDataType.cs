using System;

namespace GaltaLio.Domain.Monitor
{
    /// <summary>
    /// None is 0, so a default value carries no data.
    /// </summary>
    public enum EventDataType
    {
        None = 0,
        Integer,
        String,
        BinaryString,
        ByteArray,

        // Members that no name above stands for.
        Double = 5,
        MixedString = 6,
        MixedArray = 7
    }
}
