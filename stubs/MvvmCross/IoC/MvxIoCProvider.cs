// Stand-in for MvvmCross's IoC container (MvvmCross.IoC.MvxIoCProvider): registrations by type,
// transient, singleton and lazy singleton, constructor injection; a registration may be replaced at any time.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using MvvmCross.Base;
using MvvmCross.Exceptions;
using MvvmCross.Navigation;
using MvvmCross.Plugin.Messenger;
using MvvmCross.ViewModels;
using MvvmCross.Views;

namespace MvvmCross.IoC
{
    public class MvxIoCProvider : IMvxIoCProvider
    {
        private static readonly object InstanceLock = new object();

        public static MvxIoCProvider Instance { get; private set; }

        /// <summary>
        /// Makes a fresh container, the one Mvx.IoCProvider returns from now on, holding the services that
        /// setup and plugin loading give: inline dispatcher, messenger, navigation, view-model loader, views container.
        /// </summary>
        public static MvxIoCProvider Initialize()
        {
            lock (InstanceLock)
            {
                var ioc = new MvxIoCProvider();
                ioc.RegisterSingleton<IMvxMainThreadAsyncDispatcher>(new MvxInlineMainThreadDispatcher());
                ioc.RegisterSingleton<IMvxMessenger>(() => new MvxMessengerHub());
                ioc.LazyConstructAndRegisterSingleton<IMvxNavigationCache, MvxNavigationCache>();
                ioc.LazyConstructAndRegisterSingleton<IMvxViewModelLoader, MvxViewModelLoader>();
                ioc.LazyConstructAndRegisterSingleton<IMvxNavigationService, MvxNavigationService>();
                ioc.LazyConstructAndRegisterSingleton<IMvxViewsContainer, MvxViewsContainer>();
                Instance = ioc;
                return ioc;
            }
        }

        private sealed class Registration
        {
            public Func<object> Create;
            public bool IsSingleton;
            public bool Built;
            public object Instance;
        }

        private readonly Dictionary<Type, Registration> _registrations = new Dictionary<Type, Registration>();
        private readonly object _lock = new object();

        public bool CanResolve<T>() => CanResolve(typeof(T));

        public bool CanResolve(Type type)
        {
            lock (_lock)
                return _registrations.ContainsKey(type);
        }

        public T Resolve<T>() => (T)Resolve(typeof(T));

        public object Resolve(Type type)
        {
            Registration registration;
            lock (_lock)
            {
                if (!_registrations.TryGetValue(type, out registration))
                    throw new MvxIoCResolveException($"Failed to resolve type {type.FullName}");
                if (!registration.IsSingleton)
                    return registration.Create();
            }
            // Built outside the container lock so constructors may resolve and register freely.
            lock (registration)
            {
                if (!registration.Built)
                {
                    registration.Instance = registration.Create();
                    registration.Built = true;
                }
                return registration.Instance;
            }
        }

        public T GetSingleton<T>()
        {
            lock (_lock)
                if (!_registrations.TryGetValue(typeof(T), out var registration) || !registration.IsSingleton)
                    throw new MvxIoCResolveException($"No singleton registered for {typeof(T).FullName}");
            return Resolve<T>();
        }

        public T IoCConstruct<T>() => (T)IoCConstruct(typeof(T));

        public T IoCConstruct<T>(IDictionary<string, object> arguments) => (T)IoCConstruct(typeof(T), arguments);

        public T IoCConstruct<T>(object arguments) =>
            IoCConstruct<T>(arguments.GetType().GetProperties().Where(p => p.GetIndexParameters().Length == 0)
                .ToDictionary(p => p.Name, p => p.GetValue(arguments)));

        public object IoCConstruct(Type type, IDictionary<string, object> arguments = null)
        {
            foreach (var constructor in type.GetConstructors().OrderByDescending(c => c.GetParameters().Length))
            {
                var parameters = constructor.GetParameters();
                if (parameters.All(p => CanSupply(p, arguments)))
                    return constructor.Invoke(parameters.Select(p => Supply(p, arguments)).ToArray());
            }
            throw new MvxIoCResolveException($"No constructor of {type.FullName} has parameters that all resolve");
        }

        private bool CanSupply(ParameterInfo parameter, IDictionary<string, object> arguments)
        {
            if (arguments != null && arguments.TryGetValue(parameter.Name, out var value))
                return value == null ? !parameter.ParameterType.IsValueType : parameter.ParameterType.IsInstanceOfType(value);
            return CanResolve(parameter.ParameterType) || parameter.HasDefaultValue;
        }

        private object Supply(ParameterInfo parameter, IDictionary<string, object> arguments)
        {
            if (arguments != null && arguments.TryGetValue(parameter.Name, out var value))
                return value;
            return CanResolve(parameter.ParameterType) ? Resolve(parameter.ParameterType) : parameter.DefaultValue;
        }

        public void RegisterType<TFrom, TTo>() where TTo : TFrom =>
            Register(typeof(TFrom), new Registration { Create = () => IoCConstruct(typeof(TTo)) });

        public void RegisterSingleton<TInterface>(TInterface theObject) =>
            Register(typeof(TInterface), new Registration { IsSingleton = true, Built = true, Instance = theObject });

        public void RegisterSingleton<TInterface>(Func<TInterface> theConstructor) =>
            RegisterSingleton(typeof(TInterface), () => theConstructor());

        public void RegisterSingleton(Type tInterface, Func<object> theConstructor) =>
            Register(tInterface, new Registration { IsSingleton = true, Create = theConstructor });

        private void Register(Type type, Registration registration)
        {
            lock (_lock)
                _registrations[type] = registration;
        }
    }
}
