/*
 * Turns ISerializable objects into byte arrays and back. It picks a big-endian or little-endian
 * reader or writer and lets the object read or write its own fields through it. Serialize and
 * Deserialize are symmetric only when both use the same endianness, and Serialize's stringWithZero
 * flag is handed to the writer.
 */
using System;
using System.IO;
using System.Linq;
using GaltaLio.Domain;
using GaltaLio.Utils.BinaryReadersWriters;

namespace GaltaLio.Services
{
    public class BinarySerializeService : IBinarySerializeService
    {
        public T Deserialize<T>(byte[] data, bool isLittleEndian = true, params object[] paramList) where T : ISerializable
        {
            // Activator chooses the constructor of T that matches paramList, so with no extra
            // arguments T needs a public parameterless constructor.
            T result = (T)System.Activator.CreateInstance(typeof(T), paramList);

            using (MemoryStream stream = new MemoryStream(data))
            {
                BinaryReader reader;
                // When isLittleEndian is true (the default), the string-aware little-endian reader
                // is used, and false selects the big-endian reader.
                if (!isLittleEndian)
                {
                    reader = new BinaryReaderBigEndian(stream);
                }
                else
                {
                    reader = new BinaryReaderString(stream);
                }

                using (reader)
                {
                    // The object pulls its own fields from the reader, so how many bytes it
                    // consumes is decided by the type, not by this method.
                    result.Deserialize(reader);
                }
            }
            return result;
        }

        public byte[] Serialize(ISerializable obj, bool isLittleEndian = true, bool stringWithZero = true)
        {
            using (MemoryStream stream = new MemoryStream())
            {
                BinaryWriter writer;
                if (!isLittleEndian)
                {
                    writer = new BinaryWriterBigEndian(stream, stringWithZero);
                }
                else
                {
                    writer = new BinaryWriterString(stream, stringWithZero);
                }

                using (writer)
                {
                    obj.Serialize(writer);
                }

                // The writer has been disposed, and so flushed, before this point, and
                // MemoryStream.ToArray still returns the written bytes after the stream is closed.
                return stream.ToArray();
            }
        }
    }
}
