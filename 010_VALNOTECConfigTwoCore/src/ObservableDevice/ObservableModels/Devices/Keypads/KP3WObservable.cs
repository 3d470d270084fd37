using GaltaLio.Domain.Inputs;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels.Devices.Keypads
{
/// <summary>
    /// Клавиатура
    /// </summary>
    public class KP3WObservable : WirelessKeypadObservable
    {
        /// <summary>
        /// Конструктор
        /// </summary>
        /// <param name="input">Входная модель</param>
        public KP3WObservable(WirelessInput input) : base(input)
        {
        }
    }
}
