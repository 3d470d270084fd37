using System.Collections.Generic;
using BrabeTia.MvvmApp.Models.MenuModels;
using GaltaLio.Domain.Device;

namespace VALNOTEC.Config.Two.Core.Factories
{
    /// <summary>
    /// Builds the left menu of one device type.
    /// </summary>
    public interface ILeftMenuFactory
    {
        DeviceType Type { get; }

        ICollection<MenuItemBaseModel> GetLeftMenuItems();
    }
}
