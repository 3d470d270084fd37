/*
 * A named scheme with pattern and join attributes that groups ExtraData entries. ExtraDataList
 * starts empty rather than null.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace GaltaLio.Domain.Monitor.XmlEventsSettings
{
  public class ExtraDataScheme
  {
    [XmlAttribute]
    public string Name { get; set; }

    [XmlAttribute]
    public string Pattern { get; set; }

    [XmlAttribute]
    public string Join { get; set; }

    public List<ExtraData> ExtraDataList { get; set; }

    public ExtraDataScheme()
    {
      ExtraDataList = new List<ExtraData>();     
    }
  }
}
