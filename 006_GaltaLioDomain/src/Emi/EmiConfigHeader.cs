/*
 * Reads and writes four header strings through BinaryReader and BinaryWriter.
 */
using System.IO;

namespace GaltaLio.Domain.Emi
{
  public class EmiConfigHeader : ISerializable
  {
    public string Version { get; set; }

    public string Type { get; set; }

    public string SerialNumber { get; set; }

    public string Firmware { get; set; }

    /// <summary>
    /// Reads each field as a length-prefixed string, in the same order Serialize writes them.
    /// Changing one order breaks the other.
    /// </summary>
    public void Deserialize(BinaryReader reader)
    {
      Version = reader.ReadString();
      Type = reader.ReadString();
      SerialNumber = reader.ReadString();
      Firmware = reader.ReadString();
    }

    /// <summary>
    /// BinaryWriter.Write(string) throws on null, so all four properties must be set before this
    /// call.
    /// </summary>
    public void Serialize(BinaryWriter writer)
    {
      writer.Write(Version);
      writer.Write(Type);
      writer.Write(SerialNumber);
      writer.Write(Firmware);
    }
  }
}
