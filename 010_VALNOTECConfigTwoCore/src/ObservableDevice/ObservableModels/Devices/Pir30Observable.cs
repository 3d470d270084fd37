using GaltaLio.Domain.Inputs;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels.Devices
{
    /// <summary>
    /// Датчик PIR-30
    /// </summary>
    public class Pir30Observable : WirelessInputObservable
    {
        /// <summary>
        /// Конструктор
        /// </summary>
        /// <param name="input">Входная модель</param>
        public Pir30Observable(WirelessInput input) : base(input)
        {
        }
    }
}
