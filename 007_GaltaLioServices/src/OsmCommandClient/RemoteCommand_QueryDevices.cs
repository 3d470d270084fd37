using GaltaLio.Domain.Connection;
using GaltaLio.Exceptions;
using GaltaLio.Services.OsmCommandClient;
using GaltaLio.Utils;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;

namespace GaltaLio.Services.OsmCommandClient
{
    [XmlRoot("packet")]
    public class RemoteCommand_QueryDevices : OsmMessage
    {
        public RemoteCommand_QueryDevices() { }

        public RemoteCommand_QueryDevices(OsmCommandParams commandParams) : base(commandParams)
        {
            Command = "queryDevices";
            Src = null;
        }

        /// <summary>
        /// Returns the escaped relay source of the matching device entry, or null when the entry is
        /// not a deviceEntry or its type or serial number does not match.
        /// </summary>
        public static string GetResponse(OsmMessage response, OsmDeviceConnection gprs, string strPin, OsmClientWorkingMode workingMode, List<OsmConnector> connectors)
        {
            string strFoundSrc = null;
            if (response.Command == "deviceEntry")
            {
                if (OsmMessage.CompareType(response.Type, gprs.DeviceType.GetOsmDeviceType()))
                {
                    if (response.Sn.Equals(gprs.SerialNumber))
                    {
                        string strAc = response.Ac;
                        if (strAc != null)
                        {
                            if (gprs.DeviceType == OsmDeviceType.DtOCS08)
                            {
                                // A blank access code is replaced by "0000" only when a pin was
                                // supplied; with a null or empty pin the pin itself is used, so
                                // the comparison below is against that pin.
                                strAc = (strAc.Trim().Equals(""))
                                        ? ((strPin != null && strPin.Length > 0) ? "0000" : strPin)
                                        : strAc.Trim();
                            }
                            else
                            {
                                // Same rule as the OCS08 branch, but a blank code becomes "1111".
                                strAc = (strAc.Trim().Equals(""))
                                        ? ((strPin != null && strPin.Length > 0) ? "1111" : strPin)
                                        : strAc.Trim();
                            }
                        }

                        // The serial check runs before the code check, so a device without a TCP
                        // or UDP connector reports SERIAL even when its code is also wrong.
                        // Firmware mode skips the code check.
                        if (response.Src == null || !(RemoteCommand_QueryDevices.IsGprsConnectionWithDevice(response.Src, connectors)))
                            throw new OsmConnectionDataException("Device cannot connect to OSM (SERIAL)", new ConnectionException());
                        else if (workingMode != OsmClientWorkingMode.Firmware && (strAc == null || !strAc.Equals(strPin)))
                            throw new OsmConnectionDataException("Device cannot connect to OSM (CODE)", new WrongCodeException());
                        strFoundSrc = response.Src.HtmlEscape();
                    }
                }
            }
            return strFoundSrc;
        }

        public static bool IsGprsConnectionWithDevice(string strSRC, List<OsmConnector> connectors)
        {
            // False for an empty connector list; a null list throws.
            return connectors.Any(con => con.IsGprsConnectionWithDevice(strSRC));
        }
    }
}
