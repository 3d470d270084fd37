// Stand-in for MvvmCross.Platforms.Wpf.Views.MvxApplication: a WPF application that runs its
// program's setup (the MvxWpfSetup subclass in the application's assembly) once, when its first
// MvxWindow is initialized, so the services are there before the window is shown and activated.
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using MvvmCross.Exceptions;
using MvvmCross.Platforms.Wpf.Core;

namespace MvvmCross.Platforms.Wpf.Views
{
    public class MvxApplication : Application
    {
        private bool _setupStarted;

        internal void RunSetup(ContentControl root)
        {
            if (_setupStarted)
                return;
            _setupStarted = true;
            var setupType = GetType().Assembly.GetTypes().FirstOrDefault(t => typeof(MvxWpfSetup).IsAssignableFrom(t) && !t.IsAbstract)
                ?? throw new MvxException($"{GetType().Assembly.GetName().Name} holds no MvxWpfSetup.");
            var setup = (MvxWpfSetup)System.Activator.CreateInstance(setupType);
            setup.Run(root);
        }
    }
}
