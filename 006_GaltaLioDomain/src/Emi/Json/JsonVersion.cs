/*
 * Holds one name and value pair from a JSON configuration's version list.
 */
namespace GaltaLio.Domain.Emi.Json {
  public class JsonVersion {
    public string Name { get; set; }

    public string Value { get; set; }
  }
}
