/*
 * Event arguments that carry one status text string, set at construction and replaceable later
 * through Message.
 */
using System;

namespace LorleDor.Gateway.ASync
{
    internal class ASyncStatusEventArgs : EventArgs
    {	
        #region ctor

        internal ASyncStatusEventArgs(string message) : base()
        {
            _message = message;
        }

        #endregion
        #region Properties

        // a legacy message about what is going on...
        string _message;
        
        public string Message
        {
            get { return _message; }
            set { _message = value; }
        }
        #endregion


    }
}
