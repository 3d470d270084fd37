/*
 * Abstract base for transmitter profile view models that join search and list validation.
 * Subclasses must supply SetInactive and Search, and the list-position properties are virtual
 * auto-properties they may override.
 */
using System.Collections.Generic;

namespace SelriRix.Core.ViewModels.LeftMenu.Transmitter.ConnectionChannels
{
    using BrabeTia.MvvmApp.Messages;
    using BrabeTia.MvvmApp.Models;
    using BrabeTia.MvvmApp.ViewModels;
    using GaltaLio.Domain.Device;

    public abstract class ProfileTransmitterBaseViewModel : BaseViewModel, ISearchViewModel, IValidatorListElement
    {
        public abstract void SetInactive(IDevice device);

        public abstract void Search(BaseViewModel sender, SearchMessage message, SearchedElementsGroup searchedElementGroup);

        public virtual IEnumerable<BaseViewModel> ListView { get; set; }

        public virtual BaseViewModel ParentView { get; set; }

        public virtual int ListViewIndex { get; set; }
    }
}
