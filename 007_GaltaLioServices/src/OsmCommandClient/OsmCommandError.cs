/*
 * Command error codes, numbered implicitly from None at 0 upward. Their order therefore fixes
 * their integer values, and inserting a member shifts every later value.
 */
namespace GaltaLio.Services.OsmCommandClient {
    public enum OsmCommandError {
        None,
        BadParameterValue,
        ParameterMissing,
        ConnectorDoesNotExist,
        DeviceDoesNotExist,
        DeviceAlreadyExist,
        DeviceAccessDenied,
        SchemaDoesNotExist,
        SchemaAlreadyExist,
        SchemaAccessDenied,
        NotAuthenticated,
        BuffQueueFull,
        InvalidPhone,
        InvalidMsg,
        InvalidSrcName,
        NotAuthorized,
        CommandNotExecuted
    }
}
