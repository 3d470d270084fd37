/*
 * Converts objects to XML text with XmlSerializer and back. Output has no XML declaration and no
 * namespace attributes, and indentation follows Indent. Deserialize returns default(T) for
 * non-string input and for any failure.
 */
namespace GaltaLio.Services
{
    using System;
    using System.IO;
    using System.Xml;
    using System.Xml.Serialization;

    public class XmlSerializeService : ISerializeService
    {
        private bool _indent;

        public bool Indent
        {
            get => _indent;
            set => _indent = value;
        }

        public object Serialize(object deserialized)
        {
            var res = "";
            var namespaces = new XmlSerializerNamespaces();
            // Registering an empty prefix for the empty namespace keeps the serializer from adding
            // its default xmlns attributes to the root element.
            namespaces.Add("", "");
            // The serializer is built from the runtime type, so a derived object is written as
            // itself. A null argument throws at GetType.
            var x = new XmlSerializer(deserialized.GetType());
            var settings = new XmlWriterSettings()
            {
                Indent = Indent,
                OmitXmlDeclaration = true,
            };
            using (var stringWriter = new StringWriter())
            {
                using (var writer = XmlWriter.Create(stringWriter, settings))
                {
                    x.Serialize(writer, deserialized, namespaces);
                    res += stringWriter.ToString();
                }
            }

            return res;
        }

        public T Deserialize<T>(object serialized)
        {
            T res = default;
            if (serialized is string)
            {
                try
                {
                    // Reads with the serializer for T, so the root element must match what T
                    // expects. Otherwise the exception is caught and default(T) is returned.
                    var x = new XmlSerializer(typeof(T));
                    using (TextReader reader = new StringReader(serialized as string))
                    {
                        res = (T)x.Deserialize(reader);
                    }
                }
                catch (Exception)
                {
                    res = default;
                }
            }

            return res;
        }
    }
}
