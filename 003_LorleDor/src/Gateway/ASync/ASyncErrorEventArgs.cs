using System;

namespace LorleDor.Gateway.ASync
{
#if false // repeats ASyncErrorEventHandler in ASyncErrorEventHandler.cs (the (sender, e) form Messaging.cs uses)
        /// <summary>
    /// Delegate for System that will handle Error event
    /// </summary>
    /// <param name="e"></param>
    internal delegate void ASyncErrorEventHandler(ASyncErrorEventArgs e);
#endif

    /// <summary>
    /// Event associated with Errors
    /// </summary>
    internal class ASyncErrorEventArgs : EventArgs
    {
        /// <summary>
        /// Carries the exception together with the action that was running when it occurred.
        /// </summary>
        private Exception _ex;
        private IAction _action;
        internal ASyncErrorEventArgs(Exception ex, IAction action)
        {
            _ex = ex;
            _action = action;
        }

   /// <summary>
   /// The exception.
   /// </summary>
        public Exception Ex
        {
            get { return _ex; }
            set { _ex = value; }
        }

        /// <summary>
        /// The Action Being Completed
        /// </summary>
        public IAction Action
        {
            get { return _action; }
            set { _action = value; }
        }
    }
}
