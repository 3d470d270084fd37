// Stand-in for MvvmCross.IoC.IMvxIoCProvider (MvvmCross core IoC).
using System;
using System.Collections.Generic;

namespace MvvmCross.IoC
{
    public interface IMvxIoCProvider
    {
        bool CanResolve<T>();
        bool CanResolve(Type type);
        T Resolve<T>();
        object Resolve(Type type);
        /// <summary>Resolves a type registered as a singleton; throws for other registrations.</summary>
        T GetSingleton<T>();
        /// <summary>Builds T through the longest public constructor whose parameters all resolve.</summary>
        T IoCConstruct<T>();
        /// <summary>As above; arguments keyed by constructor parameter name go before resolution.</summary>
        T IoCConstruct<T>(IDictionary<string, object> arguments);
        /// <summary>As above; the public properties of arguments are the named arguments.</summary>
        T IoCConstruct<T>(object arguments);
        object IoCConstruct(Type type, IDictionary<string, object> arguments = null);
        /// <summary>Transient: each resolve constructs a new TTo.</summary>
        void RegisterType<TFrom, TTo>() where TTo : TFrom;
        void RegisterSingleton<TInterface>(TInterface theObject);
        /// <summary>Lazy singleton: the constructor runs on the first resolve only.</summary>
        void RegisterSingleton<TInterface>(Func<TInterface> theConstructor);
        void RegisterSingleton(Type tInterface, Func<object> theConstructor);
    }
}
