namespace GaltaLio.Services
{
    /// <summary>
    /// Indexes of the CPX DTA parameters. The monitoring events are the first one, the parameter
    /// CpxDeviceBuilder reads them from.
    /// </summary>
    public static class DtaParamEnum
    {
        public const int ParamsOnEvent = 0;
    }
}
