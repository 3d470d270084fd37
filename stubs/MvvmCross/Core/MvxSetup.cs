// Stand-in for MvvmCross.Core.MvxSetup: the platform-independent part of start-up.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using MvvmCross.IoC;
using MvvmCross.ViewModels;
using MvvmCross.Views;

namespace MvvmCross.Core
{
    /// <summary>
    /// InitializePrimary makes the container with its default services (unless one exists); InitializeSecondary creates and
    /// initializes the application and builds the view lookup; Start runs the registered IMvxAppStart.
    /// </summary>
    public abstract class MvxSetup
    {
        protected IMvxApplication App { get; private set; }

        public virtual void InitializePrimary()
        {
            if (MvxIoCProvider.Instance == null)
                MvxIoCProvider.Initialize();
        }

        public virtual void InitializeSecondary()
        {
            App = CreateApp();
            Mvx.IoCProvider.RegisterSingleton(App);
            App.Initialize();
            InitializeViewLookup(FindViewLookup());
        }

        public void Start(object hint = null) => Mvx.IoCProvider.Resolve<IMvxAppStart>().StartAsync(hint);

        protected abstract IMvxApplication CreateApp();

        public virtual IEnumerable<Assembly> GetViewModelAssemblies() => new[] { App.GetType().Assembly };

        /// <summary>The assemblies whose IMvxView classes are looked up; the platform setup names them.</summary>
        public virtual IEnumerable<Assembly> GetViewAssemblies() => new[] { GetType().Assembly };

        protected virtual IMvxViewsContainer InitializeViewLookup(IDictionary<Type, Type> viewModelViewLookup)
        {
            var container = Mvx.IoCProvider.Resolve<IMvxViewsContainer>();
            container.AddAll(viewModelViewLookup);
            return container;
        }

        /// <summary>By name: the view XView (or XView with no "View" ending) shows the view model XViewModel.</summary>
        private IDictionary<Type, Type> FindViewLookup()
        {
            var viewModels = GetViewModelAssemblies().SelectMany(a => a.GetTypes())
                .Where(t => typeof(IMvxViewModel).IsAssignableFrom(t) && !t.IsAbstract)
                .GroupBy(t => t.Name).ToDictionary(g => g.Key, g => g.First());
            var lookup = new Dictionary<Type, Type>();
            foreach (var view in GetViewAssemblies().SelectMany(a => a.GetTypes()).Where(t => typeof(IMvxView).IsAssignableFrom(t) && !t.IsAbstract))
            {
                var name = view.Name.EndsWith("View", StringComparison.Ordinal) ? view.Name + "Model" : view.Name + "ViewModel";
                if (viewModels.TryGetValue(name, out var viewModel))
                    lookup[viewModel] = view;
            }
            return lookup;
        }
    }
}
