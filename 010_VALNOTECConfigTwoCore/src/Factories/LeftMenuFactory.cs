/*
 * Maps a device to its side-menu entries by searching a fixed registry of per-model factories for
 * one whose Type equals the device's type.
 */
using BrabeTia.MvvmApp.Models.MenuModels;
using GaltaLio.Domain.Device;
using System.Collections.Generic;

namespace VALNOTEC.Config.Two.Core.Factories
{
    public static class LeftMenuFactory
    {
        /// <summary>
        /// The registry is searched in this order, so if two factories report the same type, the
        /// earlier one wins.
        /// </summary>
        private static readonly ICollection<ILeftMenuFactory> AllFactories = new List<ILeftMenuFactory>
        {
            new Lx2NBLeftMenuFactory(),
            new Lx20BLeftMenuFactory(),
            new Lx2MLeftMenuFactory(),
            new Lx3NBLeftMenuFactory(),
            new Lx30BLeftMenuFactory(),
            new Epx400LeftMenuFactory(),
            new Epx400XCLeftMenuFactory(),
            new Lx400XCLeftMenuFactory(),
            new Epx400A20CULeftMenuFactory(),
            new PX200NBLeftMenuFactory(),
            new Wx2NBLeftMenuFactory(),
            new Cpx200NBLeftMenuFactory(),
            new Cpx230NWBLeftMenuFactory(),
            new Cpx300WLeftMenuFactory()
        };

        public static ICollection<MenuItemBaseModel> GetLeftMenuItems(this IDevice device)
        {
            foreach (var viewModel in AllFactories)
            {
                if (viewModel.Type == device.Type)
                {
                    return viewModel.GetLeftMenuItems();
                }
            }
            // An unmatched device type yields a new empty list rather than null.
            return new List<MenuItemBaseModel>();
        }
    }
}
