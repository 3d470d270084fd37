/*
 * Holds the names of the environment variables that carry the URLs of the OSM command service and
 * the device integration service. The values here are the variable names, not the URLs.
 */
namespace GaltaLio.Core
{
	public class GaltaLioEnvironments
	{
		public const string IntegrationsServicesOsmCommandServiceUrl = "INTEGRATIONS_SERVICES_OSM_COMMAND_SERVICE_URL";
		public const string IntegrationsServicesDeviceServiceUrl = "INTEGRATIONS_SERVICES_DEVICE_SERVICE_URL";
	}
}
