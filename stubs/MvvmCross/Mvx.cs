// Stand-in for MvvmCross's static Mvx entry point (MvvmCross core).
using MvvmCross.IoC;

namespace MvvmCross
{
    public static class Mvx
    {
        /// <summary>The process-wide container; made with the default services on first use.</summary>
        public static IMvxIoCProvider IoCProvider => MvxIoCProvider.Instance ?? MvxIoCProvider.Initialize();
    }
}
