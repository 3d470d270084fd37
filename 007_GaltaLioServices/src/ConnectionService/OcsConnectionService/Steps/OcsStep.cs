using System;
using GaltaLio.Exceptions;
using GaltaLio.Resources;

namespace GaltaLio.Services.ConnectionService.OcsConnectionService.Steps
{
    /// <summary>
    /// Base for one relay operation; Run performs it synchronously and returns its result.
    /// </summary>
    public abstract class OcsStep<T>
    {
        protected OcsClient _ocsClient;

        /// <summary>
        /// Used by steps that never check cancellation, so ConnectionId stays Guid.Empty.
        /// </summary>
        public OcsStep(OcsClient ocsClient)
        {
            _ocsClient = ocsClient;
        }

        public OcsStep(OcsClient ocsClient, Guid connectionId)
            : this(ocsClient)
        {
            ConnectionId = connectionId;
        }

        protected Guid ConnectionId { get; }

        public abstract T Run();

        /// <summary>
        /// Maps a one-letter device reply code to an exception; it always throws, and any unlisted
        /// letter becomes UnknownError.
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
