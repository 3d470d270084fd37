using System.Linq;
using BrabeTia.MvvmApp.Models.MenuModels;
using VALNOTEC.Config.Two.Core.ViewModels;
using Xunit;

namespace Core.Tests
{
    // It replaces the process's container and sets the application data folder, so it runs with no other test.
    [CollectionDefinition("Process container", DisableParallelization = true)]
    public class ProcessContainer { }

    [Collection("Process container")]
    public class AppStartTests
    {
        [Fact]
        public void CoreAppStartsOnMainViewModelWithItsMenusBuilt()
        {
            var setup = HeadlessSetup.StartApp();

            var main = Assert.IsType<MainViewModel>(Assert.Single(setup.Shown));
            Assert.Equal(main.RightMenuModelsDevice, main.RightMenuTabs);
            Assert.Contains(main.RightMenuModelsDevice.OfType<MenuItemModel>(), m => m.Content is ReadConfigurationViewModel);
            Assert.DoesNotContain(main.RightMenuModelsStart, m => m.HiddenInStartView);
        }
    }
}
