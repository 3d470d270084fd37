/*
 * Holds a JSON configuration's file version, its named versions and its smart-home configuration.
 * Versions starts as an empty list rather than null.
 */
using System.Collections.Generic;
using GaltaLio.Tcl.Domain.Configuration;

namespace GaltaLio.Domain.Emi.Json {
  public class JsonConfiguration  {
    public string FileVersion { get; set; }

    public ICollection<JsonVersion> Versions { get; set; }

    public SmartHomeConfiguration SmartHomeConfiguration { get; set; }

    public JsonConfiguration() {
      Versions = new List<JsonVersion>();
    }
  }
}
