using System;

namespace LorleDor.Gateway.ASync
{
    /// <summary>
    /// Event associated with a completed command: the gateway's Return (null for a wait) and the
    /// action that ran.
    /// </summary>
    internal class ASyncCompletedEventArgs : EventArgs
    {
        private Return _return;
        private IAction _action;

        internal ASyncCompletedEventArgs(Return ret, IAction action)
        {
            _return = ret;
            _action = action;
        }

        public Return Return
        {
            get { return _return; }
            set { _return = value; }
        }

        public IAction Action
        {
            get { return _action; }
            set { _action = value; }
        }
    }
}
