/*
 * Base for OSM operations: RunSingleCommand sends one packet through the client's blocking send
 * and returns the reply text, and ThrowExceptionFNISTECResult turns a one-letter device error code
 * into the matching exception.
 */
using System.Security.Cryptography;
using GaltaLio.DataContext;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Resources;
using GaltaLio.Services.Contracts;
using GaltaLio.Utils;
using GaltaLio.Exceptions;

namespace GaltaLio.Services.OsmCommandClient
{
    // abstract class for OSM operations where first part is same
    public abstract class OsmCommandClientOperation
    {
        /// <summary>
        /// The reply is captured by the OnSuccess callback, so it is set only if
        /// SendCommandBlocking invokes that callback before returning. On error the client is told
        /// to terminate, the message is logged and an empty string is returned.
        /// </summary>
        public string RunSingleCommand(OsmCommandClientOperationInterface OsmClient, OsmPacket command, string ItemName)
        {
            string response = "";
            OsmClient.Log.Info(ItemName + ": " + command.ToXML());
            OsmResponseActions resAct = new OsmResponseActions
            {
                OnSuccess = (msg, data) =>
                {
                    response = msg.GetResult(command.msg);
                    OsmClient.Log.Info(ItemName + ": OK: " + msg.ToXML());
                },
                OnError = (msg, data) =>
                {
                    OsmClient.Log.Error(ItemName + ": ERR: " + msg.ErrorMessage);
                    OsmClient.SetTerminate();
                }
            };

            OsmClient.SendCommandBlocking(command, resAct, false);

            return response;
        }

        /// <summary>
        /// Always throws: F and E raise DeviceDatabaseException, the other known letters raise
        /// WirelessDeviceException with their own message, and any other character raises
        /// WirelessDeviceException with the generic unknown-error message.
        /// </summary>
        protected void ThrowExceptionFNISTECResult(char errorCode)
        {
            switch (errorCode)
            {
                case 'F':
                    throw new DeviceDatabaseException(Resource.LackOfSpaceToSaveDevice);
                case 'N':
                    throw new WirelessDeviceException(Resource.ThereIsNoDeviceWithThisLineNumber);
                case 'I':
                    throw new WirelessDeviceException(Resource.ThereIsAlreadyDeviceWithThisLineNumber);
                case 'S':
                    throw new WirelessDeviceException(Resource.ThereIsAlreadyDeviceWithThisSerialNumber);
                case 'T':
                    throw new WirelessDeviceException(Resource.WrongDeviceType);
                case 'E':
                    throw new DeviceDatabaseException(Resource.FlashMemoryError);
                case 'C':
                    throw new WirelessDeviceException(Resource.WrongCommandFormat);
                case 'R':
                    throw new WirelessDeviceException(Resource.ThereIsAlreadyDeviceWithThisRadioID);
                case 'D':
                    throw new WirelessDeviceException(Resource.DeviceRadioConnectionFailed);
                default:
                    throw new WirelessDeviceException(Resource.UnknownError);
            }
        }
    }
}
