// Stand-in for MvvmCross.ViewModels.MvxMainThreadDispatchingObject and MvxNotifyPropertyChanged.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq.Expressions;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using MvvmCross.Base;

namespace MvvmCross.ViewModels
{
    public abstract class MvxMainThreadDispatchingObject
    {
        /// <summary>The dispatcher registered now (looked up each time, so a platform may replace it).</summary>
        protected IMvxMainThreadAsyncDispatcher AsyncDispatcher => Mvx.IoCProvider.Resolve<IMvxMainThreadAsyncDispatcher>();

        protected void InvokeOnMainThread(Action action, bool maskExceptions = true) =>
            AsyncDispatcher.ExecuteOnMainThreadAsync(action, maskExceptions);
    }

    public abstract class MvxNotifyPropertyChanged : MvxMainThreadDispatchingObject, INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>Stores the value and raises PropertyChanged when it differs from the stored one.</summary>
        protected bool SetProperty<T>(ref T storage, T value, [CallerMemberName] string propertyName = null)
        {
            if (EqualityComparer<T>.Default.Equals(storage, value))
                return false;
            storage = value;
            RaisePropertyChanged(propertyName);
            return true;
        }

        protected Task RaisePropertyChanged<T>(Expression<Func<T>> property)
        {
            var body = property.Body is UnaryExpression unary ? unary.Operand : property.Body;
            return RaisePropertyChanged(((MemberExpression)body).Member.Name);
        }

        /// <summary>Raised through the main-thread dispatcher; an empty name means every property.</summary>
        protected Task RaisePropertyChanged(string whichProperty = "") =>
            AsyncDispatcher.ExecuteOnMainThreadAsync(() => PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(whichProperty)));

        public Task RaiseAllPropertiesChanged() => RaisePropertyChanged(string.Empty);
    }
}
