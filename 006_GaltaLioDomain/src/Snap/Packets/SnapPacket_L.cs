/*
 * Base for the two-letter 'L' packets: it wraps the binary Deserialize and Serialize overrides in
 * string entry points through a UTF-8 MemoryStream, and chooses the concrete subclass for incoming
 * text by name prefix. Callers use CreateInstanceFromString first and then DeserializeFromString
 * on the result, because the factory reads no data.
 */
using GaltaLio.Utils.BinaryReadersWriters;
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Text;

namespace GaltaLio.Domain.Snap.Packets
{
    public abstract class SnapPacket_L : SnapPacketBase
    {
        public override string Name => "L";
        public bool Result { get; protected set; }
        /// <summary>
        /// The error code stays Unknown unless a subclass reads an error character after a '0'
        /// result byte.
        /// </summary>
        public SnapL_Error ErrorCode { get; protected set; } = SnapL_Error.Unknown;

        public void DeserializeFromString(string data)
        {
            var outputData = Encoding.UTF8.GetBytes(data);
            using (var memoryStream = new MemoryStream())
            {
                memoryStream.Write(outputData, 0, outputData.Length);
                // The stream is rewound because after Write its position is at the end and the
                // reader would see no data.
                memoryStream.Position = 0;
                using (var reader = new BinaryReaderString(memoryStream))
                {
                    this.Deserialize(reader);
                }
            }
        }

        public string SerializeToString()
        {
            using (var memoryStream = new MemoryStream())
            {
                using (var writer = new BinaryWriterString(memoryStream))
                {
                    this.Serialize(writer);
                    return Encoding.UTF8.GetString(memoryStream.ToArray());
                }
            }
        }

        /// <summary>
        /// Only direct subclasses are considered. One of each is created through its parameterless
        /// constructor, and the first whose Name prefixes data is returned, or null if none does;
        /// e.g. text starting 'LL' yields SnapPacket_LL.
        /// </summary>
        public static SnapPacket_L CreateInstanceFromString(string data)
        {
            List<Type> subtypes = new List<Type>();
            foreach (Type type in Assembly.GetAssembly(typeof(SnapPacket_L)).GetTypes())
            {
                if (type.BaseType == typeof(SnapPacket_L))
                {
                    subtypes.Add(type);
                }
            }

            foreach (var subtype in subtypes)
            {
                var instance = (SnapPacket_L)Activator.CreateInstance(subtype);
                if (data.StartsWith(instance.Name))
                {
                    return instance;
                }
            }

            return null;
        }
    }
}
