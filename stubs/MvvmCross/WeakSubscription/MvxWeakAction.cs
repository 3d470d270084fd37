// Stand-in for MvvmCross.WeakSubscription: a handler held without keeping its target alive.
using System;
using System.Reflection;

namespace MvvmCross.WeakSubscription
{
    public class MvxWeakAction<T>
    {
        private readonly WeakReference _target;
        private readonly MethodInfo _method;
        private readonly Action<T> _static;

        public MvxWeakAction(Action<T> action)
        {
            if (action.Target == null)
                _static = action;
            else
            {
                _target = new WeakReference(action.Target);
                _method = action.Method;
            }
        }

        public bool IsAlive => _static != null || _target.IsAlive;

        public void Invoke(T argument)
        {
            if (_static != null)
            {
                _static(argument);
                return;
            }
            var target = _target.Target;
            if (target != null)
            {
                try
                {
                    _method.Invoke(target, new object[] { argument });
                }
                catch (TargetInvocationException e) when (e.InnerException != null)
                {
                    System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(e.InnerException).Throw();
                }
            }
        }
    }
}
