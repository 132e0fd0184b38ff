/*
 * Wraps an action and an optional predicate as a WPF command, so that a XAML binding can invoke
 * code. Every member catches its own exceptions and passes them to MyOutput.LogException, so none
 * of them reach the caller.
 */
using System;
using PelvaNia.AT_AU.Util;
using System.Windows.Input;

namespace PelvaNia.AT_AU.SysTray.Commands
{
    public class IconCommands : ICommand
    {

        private Predicate<object> _canExecute;
        private Action<object> _executeAction;

        public event EventHandler CanExecuteChanged;

        /// <summary>
        /// Either delegate may be null. The UpdateCanExecute call here raises nothing, because no
        /// handler can subscribe before the constructor returns.
        /// </summary>
        public IconCommands(Action<object> executeAction, Predicate<object> canExecute = null)
        {
            try
            {
                this._executeAction = executeAction;
                this._canExecute = canExecute;
                this.UpdateCanExecute();
            }
            catch (Exception e)
            {
                MyOutput.LogException(e, ReflectionUtil.get_current_method_name());
            }
        }

        public void UpdateCanExecute()
        {
            try {
                if (CanExecuteChanged != null)
                {
                    CanExecuteChanged(this, new EventArgs());
                }
            }
            catch (Exception e)
            {
                MyOutput.LogException(e, ReflectionUtil.get_current_method_name());
            }
        }

        /// <summary>
        /// Returns true when no predicate was given. It also returns true when the predicate
        /// throws, because the exception is logged and control falls through to the final return.
        /// </summary>
        public bool CanExecute(object parameter)
        {
            try { 
                if (_canExecute != null)
                {
                    return _canExecute(parameter);
                }
            }
            catch (Exception e)
            {
                MyOutput.LogException(e, ReflectionUtil.get_current_method_name());
            }
            return true;
        }

        /// <summary>
        /// A null action makes this a no-op.
        /// </summary>
        public void Execute(object parameter)
        {
            try {
                if (_executeAction != null)
                {
                    _executeAction(parameter);
                }
            }
            catch (Exception e)
            {
                MyOutput.LogException(e, ReflectionUtil.get_current_method_name());
            }
        }
    }
}
