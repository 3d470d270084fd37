// Stand-in for MvvmCross.IoC.MvxIoCExtensions and MvxTypeExtensions (registration helpers and the type scan).
using System;
using System.Collections.Generic;
using System.Linq;

namespace MvvmCross.IoC
{
    public static class MvxIoCExtensions
    {
        /// <summary>Registers TType, built through constructor injection on the first resolve of TInterface.</summary>
        public static void LazyConstructAndRegisterSingleton<TInterface, TType>(this IMvxIoCProvider ioc) where TType : TInterface =>
            ioc.RegisterSingleton<TInterface>(() => ioc.IoCConstruct<TType>());

        /// <summary>Builds TType now and registers that instance.</summary>
        public static void ConstructAndRegisterSingleton<TInterface, TType>(this IMvxIoCProvider ioc) where TType : TInterface =>
            ioc.RegisterSingleton<TInterface>(ioc.IoCConstruct<TType>());
    }

    public class ServiceTypeAndImplementationTypePair
    {
        public ServiceTypeAndImplementationTypePair(List<Type> serviceTypes, Type implementationType)
        {
            ServiceTypes = serviceTypes;
            ImplementationType = implementationType;
        }

        public List<Type> ServiceTypes { get; }
        public Type ImplementationType { get; }
    }

    public static class MvxTypeExtensions
    {
        public static IEnumerable<Type> EndingWith(this IEnumerable<Type> types, string endingWith) =>
            types.Where(t => t.Name.EndsWith(endingWith, StringComparison.Ordinal));

        /// <summary>Pairs each type with every interface it implements.</summary>
        public static IEnumerable<ServiceTypeAndImplementationTypePair> AsInterfaces(this IEnumerable<Type> types) =>
            types.Select(t => new ServiceTypeAndImplementationTypePair(t.GetInterfaces().ToList(), t));

        /// <summary>One instance per implementation, built on first resolve and shared by all its interfaces.</summary>
        public static void RegisterAsLazySingleton(this IEnumerable<ServiceTypeAndImplementationTypePair> pairs)
        {
            var ioc = Mvx.IoCProvider;
            foreach (var pair in pairs)
            {
                var instance = new Lazy<object>(() => ioc.IoCConstruct(pair.ImplementationType));
                foreach (var serviceType in pair.ServiceTypes)
                    ioc.RegisterSingleton(serviceType, () => instance.Value);
            }
        }
    }
}
