using GaltaLio.Domain.Inputs;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels.Devices
{
    /// <summary>
    /// Датчик PIRCAM-30
    /// </summary>
    public class Pircam30Observable : WirelessInputObservable
    {
        /// <summary>
        /// Конструктор
        /// </summary>
        /// <param name="input">Входная модель</param>
        public Pircam30Observable(WirelessInput input) : base(input)
        {
        }
    }
}
