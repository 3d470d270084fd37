using System.Collections.Generic;
using GaltaLio.Domain.SmartTag;
using GaltaLio.Domain.Users;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels.Devices
{
    /// <summary>
    /// Брелок STAG-30
    /// </summary>
    public class Stag30SmartTagObservable : SmartTagObservable
    {
        /// <summary>
        /// Конструктор
        /// </summary>
        /// <param name="users">Пользователи</param>
        /// <param name="smartTag">Входная модель устройства</param>
        public Stag30SmartTagObservable(ICollection<IUser> users, ISmartTag smartTag) : base(users, smartTag)
        {
        }
    }
}
