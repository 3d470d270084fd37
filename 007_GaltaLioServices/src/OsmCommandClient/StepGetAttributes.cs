/*
 * Queries each attribute of a mode-specific attribute set from the device asynchronously and fills
 * the set from the replies. Each request carries callbacks that store the returned value. On
 * error, an attribute with a default gets that default stored; one without a default records the
 * message and terminates the client, which stops further requests. After queuing, the method waits
 * for processing and throws OsmClientException if any attribute still lacks a value. Progress is
 * reported as a share of handled replies, except in History mode.
 */
using System;
using System.Collections.Generic;
using GaltaLio.Utils;

namespace GaltaLio.Services.OsmCommandClient
{
    public class StepGetAttributes : OsmCommandClientOperation
    {
        public DeviceAttributesSet Run(OsmCommandClientOperationInterface osmClient, OsmClientWorkingMode mode)
        {
            var attributesSet = new DeviceAttributesSet(mode);
            var errorMessages = new List<string>();

            // Denominator for progress; every handled reply, stored or defaulted, counts toward
            // it.
            var maxResponses = attributesSet.Count;
            var responsesGot = 0;

            // In History mode progress is never touched, not even reset to zero.
            var isChangeProgressValue = mode != OsmClientWorkingMode.History;

            if (isChangeProgressValue)
            {
                osmClient.Actions.ChangeProgressValue(0);
            }

            // Empties the pool of pending answers before this step queues its own requests.
            osmClient.ClearCommandAnswerWaitingPool();

            foreach (var attribute in attributesSet.attributes)
            {
                // Stops queuing once an earlier error callback has terminated the client.
                if (osmClient.IsTerminated())
                    break;

                var getAttributePacket = osmClient.CommandBuilder.GetAttribute(attribute);

                OsmResponseActions respActions =
                    new OsmResponseActions
                    {
                        OnSuccess = (msg, data) =>
                        {
                            try
                            {
                                osmClient.Log.Info($"Got attribute {attribute.Name}: {msg.ToXML()}");
                                // If Set throws, the attribute stays empty and the final
                                // AllHaveValues check raises the exception instead.
                                attributesSet.Set(attribute.Name, msg.SendAnyCommandResult);
                            }
                            catch
                            {
                                // do not need to save attribute
                            }

                            // Counts the reply even when Set failed, so progress tracks replies
                            // rather than stored values.
                            responsesGot++;
                            if (isChangeProgressValue)
                            {
                                osmClient.Actions.ChangeProgressValue(
                                    Functions.ChangeAsPercent(responsesGot, maxResponses));
                            }
                        },
                        OnError = (msg, data) =>
                        {
                            osmClient.Log.Error($"Error getting attribute {attribute.Name}: {msg.ErrorMessage}");
                            // Only attributes without a default are treated as required and abort
                            // the whole step.
                            if (attribute.Default == null)
                            {
                                // Messages arriving after termination are not recorded, so the
                                // list mostly holds the error that caused termination.
                                if (!osmClient.IsTerminated())
                                {
                                    errorMessages.Add(msg.ErrorMessage);
                                }
                                osmClient.SetTerminate();
                            }
                            else
                            {
                                try
                                {
                                    // The default is passed to Set in an "ATTRIBUTE=<value>"
                                    // string in place of the device's reply text.
                                    var val = $"ATTRIBUTE={attribute.Default}";
                                    osmClient.Log.Error(
                                        $"Attribute not required, setting default {attribute.Name}: {val}");
                                    attributesSet.Set(attribute.Name, val);
                                }
                                catch
                                {
                                    // do not need to save attribute
                                }

                                responsesGot++;
                                if (isChangeProgressValue)
                                {
                                    osmClient.Actions.ChangeProgressValue(
                                        Functions.ChangeAsPercent(responsesGot, maxResponses));
                                }
                            }
                        }
                    };

                osmClient.Log.Info($"Query attribute {attribute.Name}: {getAttributePacket.ToXML()}");

                osmClient.SendCommandAsync(getAttributePacket, respActions);
            }

            // The return value is ignored; completeness is judged only by the attribute set
            // itself.
            osmClient.WaitForAllProcessed();

            // This can throw with an empty message list, for example when Set failed silently
            // inside a success callback.
            if (attributesSet.AllHaveValues() == false)
            {
                throw new OsmClientException("StepGetDeviceAttributes", errorMessages);
            }

            return attributesSet;
        } 
    }
}
