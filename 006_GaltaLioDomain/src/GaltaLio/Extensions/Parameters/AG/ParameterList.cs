namespace GaltaLio.Extensions.Parameters.AG
{
    /// <summary>
    /// Slots of the AG parameters, one per class.
    /// </summary>
    public enum ParameterList
    {
        AgCellularNetworkTestPeriod,
        AgServerIntervalBetweenConnectionAttempts,
        AgServerBackupIntervalBetweenConnectionAttempts,
        AgConectionAttemptsBeforeSwichingToServerBackup,
        AgConectionAttemptsBeforeSwichingToServerPrimary,
        AgCellularNetworkNetworkParametersDns1,
        AgCellularNetworkNetworkParametersDns2,
        AgCellularNetworkPrimaryServerAddress,
        AgCellularNetworkBackupServerAddress,
        AgCellularNetworkPrimaryServerPortNumber,
        AgCellularNetworkBackupServerPortNumber,
        AgGlobalOptions
    }
}
