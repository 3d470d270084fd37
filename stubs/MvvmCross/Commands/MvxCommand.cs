// Stand-in for MvvmCross.Commands: MvxCommand, MvxAsyncCommand(<T>), their interfaces, and the command
// collection built from a view model's "...Command" methods.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Threading.Tasks;
using System.Windows.Input;

namespace MvvmCross.Commands
{
    public interface IMvxCommand : ICommand
    {
        void RaiseCanExecuteChanged();
    }

    public interface IMvxAsyncCommand : IMvxCommand
    {
        Task ExecuteAsync(object parameter = null);
    }

    public interface IMvxAsyncCommand<T> : IMvxAsyncCommand
    {
    }

    public class MvxCommand : IMvxCommand
    {
        private readonly Action<object> _execute;
        private readonly Func<object, bool> _canExecute;

        public MvxCommand(Action execute, Func<bool> canExecute = null)
            : this(_ => execute(), canExecute == null ? (Func<object, bool>)null : _ => canExecute())
        {
        }

        protected internal MvxCommand(Action<object> execute, Func<object, bool> canExecute)
        {
            _execute = execute;
            _canExecute = canExecute;
        }

        public event EventHandler CanExecuteChanged;

        public bool CanExecute(object parameter) => _canExecute == null || _canExecute(parameter);

        public void Execute(object parameter)
        {
            if (CanExecute(parameter))
                _execute(parameter);
        }

        public void RaiseCanExecuteChanged() => CanExecuteChanged?.Invoke(this, EventArgs.Empty);
    }

    /// <summary>While a run is in progress the command cannot be executed again.</summary>
    public class MvxAsyncCommand : IMvxAsyncCommand
    {
        private readonly Func<object, Task> _execute;
        private readonly Func<object, bool> _canExecute;
        private int _running;

        public MvxAsyncCommand(Func<Task> execute, Func<bool> canExecute = null)
            : this(_ => execute(), canExecute == null ? (Func<object, bool>)null : _ => canExecute())
        {
        }

        protected internal MvxAsyncCommand(Func<object, Task> execute, Func<object, bool> canExecute)
        {
            _execute = execute;
            _canExecute = canExecute;
        }

        public event EventHandler CanExecuteChanged;

        public bool CanExecute(object parameter) => _running == 0 && (_canExecute == null || _canExecute(parameter));

        public async void Execute(object parameter) => await ExecuteAsync(parameter);

        public async Task ExecuteAsync(object parameter = null)
        {
            if (!CanExecute(parameter))
                return;
            _running++;
            RaiseCanExecuteChanged();
            try
            {
                await _execute(parameter);
            }
            finally
            {
                _running--;
                RaiseCanExecuteChanged();
            }
        }

        public void RaiseCanExecuteChanged() => CanExecuteChanged?.Invoke(this, EventArgs.Empty);
    }

    public class MvxAsyncCommand<T> : MvxAsyncCommand, IMvxAsyncCommand<T>
    {
        public MvxAsyncCommand(Func<T, Task> execute, Func<T, bool> canExecute = null)
            : base(p => execute((T)p), canExecute == null ? (Func<object, bool>)null : p => canExecute((T)p))
        {
        }
    }

    public interface IMvxCommandCollection
    {
        /// <summary>The command made from the method "{name}Command", or null.</summary>
        ICommand this[string name] { get; }
    }

    public class MvxCommandCollectionBuilder
    {
        /// <summary>
        /// One command per public instance method named "...Command" taking no or one parameter (the
        /// parameterless one where both exist), keyed by the name without "Command".
        /// </summary>
        public IMvxCommandCollection BuildCollectionFor(object owner)
        {
            var commands = new Dictionary<string, ICommand>();
            var methods = owner.GetType().GetMethods(BindingFlags.Public | BindingFlags.Instance)
                .Where(m => m.Name.EndsWith("Command", StringComparison.Ordinal) && m.Name.Length > 7 && m.GetParameters().Length <= 1)
                .OrderBy(m => m.GetParameters().Length);
            foreach (var method in methods)
            {
                var name = method.Name.Substring(0, method.Name.Length - 7);
                if (commands.ContainsKey(name))
                    continue;
                Func<object, object> invoke = p => method.Invoke(owner, method.GetParameters().Length == 0 ? null : new[] { p });
                commands[name] = typeof(Task).IsAssignableFrom(method.ReturnType)
                    ? new MvxAsyncCommand(p => (Task)invoke(p), null)
                    : (ICommand)new MvxCommand(p => invoke(p), null);
            }
            return new CommandCollection(commands);
        }

        private sealed class CommandCollection : IMvxCommandCollection
        {
            private readonly Dictionary<string, ICommand> _commands;

            public CommandCollection(Dictionary<string, ICommand> commands) => _commands = commands;

            public ICommand this[string name] => _commands.TryGetValue(name, out var command) ? command : null;
        }
    }
}
