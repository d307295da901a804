/*
 * Wraps a delegate as a WPF ICommand. Execute passes the command parameter straight to the action,
 * and CanExecute returns true for any parameter.
 */
using System;
using System.Windows.Input;

namespace JustTweets.ViewModel
{
    /// <summary>
    /// A command that runs its action, always executable.
    /// </summary>
    public class ActionCommand : ICommand
    {
        private readonly Action<object> _action;

        public ActionCommand(Action<object> action)
        {
            _action = action;
        }

        /// <summary>
        /// The accessors are empty because CanExecute never changes, so no subscriber is kept or
        /// raised.
        /// </summary>
        public event EventHandler CanExecuteChanged { add { } remove { } }

        public bool CanExecute(object parameter)
        {
            return true;
        }

        public void Execute(object parameter)
        {
            _action(parameter);
        }
    }
}
