/*
 * Names modem kinds with implicit values from Unknown = 0 to ZTE_AC2726 = 9, so inserting a member
 * shifts every later number.
 */
namespace GaltaLio.Domain.Device
{
    public enum DeviceModem
    {
        Unknown,
        SIMCOM_SIM300C,
        CINTERION_MODEM,
        WAVECOM_Q2686,
        TIBBO_EM203A,
        UBLOX_MODEM,
        QUECTEL_MODEM,
        TELIT_MODEM,
        ESPRESSIF_MODEM,
        ZTE_AC2726
    }
}
