/*
 * Parses and holds four text fields read from a byte block: config version, device type name,
 * serial and firmware. DeviceTypeName and DeviceType are kept in step, so setting either one
 * updates both.
 */
using System;
using System.Text;
using GaltaLio.Domain.Device;

namespace GaltaLio.Domain.Emi
{
  public class EmiAdditionalData
  {
    private string _deviceTypeName;
    private DeviceType _deviceType;

    public string ConfigVersion { get; set; }
    public string DeviceTypeName
    {
      get {
        return _deviceTypeName;
      }
      // Parses without regard to case. Null, empty or unparsable text leaves None, and TPTv2 is
      // stored as ActiveTrack2. The name is then rewritten from the enum, so "lx20" reads back as
      // "LX20".
      set {
        _deviceType = DeviceType.None;
        try {
          if(!string.IsNullOrEmpty(value)) {
            var newDev = (DeviceType)Enum.Parse(typeof(DeviceType), value, true);
            if(newDev == DeviceType.TPTv2) {
              newDev = DeviceType.ActiveTrack2;
            }
            _deviceType = newDev;
          }
        }
        catch(Exception) {
        }
        _deviceTypeName = _deviceType.ToString();
      }
    }
    public DeviceType DeviceType {
      get {
        return _deviceType;
      }
      set {
        _deviceType = value;
        _deviceTypeName = value.ToString();
      }
    }
    public string DeviceSerial { get; set; }
    public string FirmwareVersion { get; set; }

    public EmiAdditionalData() {
      Init();
    }

    public EmiAdditionalData(byte[] data) {
      Deserialize(data);
    }

    private void Init() {
      ConfigVersion = "";
      // This goes through the setter, so DeviceTypeName reads "None", not empty, after Init.
      DeviceTypeName = "";
      DeviceSerial = "";
      FirmwareVersion = "";
    }

    /// <summary>
    /// Skips the first four bytes, then splits the rest on zero bytes into the four fields in
    /// order. A string with no closing zero is dropped, and anything after the fourth string is
    /// ignored.
    /// </summary>
    public void Deserialize(byte[] data) {
      Init();
      if(data == null) {
        return;
      }
      var tmp = "";
      var part = 0;
      for(var i=4;i<data.Length;i++) {
        if(data[i] == 0) {       
          if(part == 0) {
            ConfigVersion = tmp;
          }
          else if(part == 1) {
            DeviceTypeName = tmp;
          }
          else if(part == 2) {
            DeviceSerial = tmp;
          }
          else if(part == 3) {
            FirmwareVersion = tmp;
            break;
          }
          tmp = "";
          ++part;
          continue;
        }
        // Each byte is decoded on its own as ASCII, so bytes above 127 become '?'.
        tmp += Encoding.ASCII.GetString(data, i, 1);
      }
    }
  }
}
