/*
 * Runs MessageController.PostToGateway for one account and action on a thread-pool thread through
 * the delegate's BeginInvoke. It then reports the returned Return or the thrown exception through
 * RaiseComplete or RaiseError, which come from ASyncCommand. _isExecuting marks the post as in
 * flight between Execute and the callback.
 */
using System;
using System.Runtime.Remoting.Messaging;
using LorleDor.Gateway.v2;
using static LorleDor.Messaging;
using Action = LorleDor.Gateway.v2.Action;

namespace LorleDor.Gateway.ASync
{
    class ASyncPost : ASyncCommand
    {
        // Create method for an asynchronous call.
        private delegate Return ASyncPostDelegate(Account account, Action action);
        private ASyncPostDelegate _invoke;
        private Account _account;
        private Action _action;

        public ASyncPost(Account account, Action action)
        {
            _account = account;
            _action = action;
            _invoke = new ASyncPostDelegate(MessageController.PostToGateway);
        }

        public void Execute()
        {
            _invoke.BeginInvoke(_account, _action, new AsyncCallback(CallBack), null);
            _isExecuting = true;
        }

        private void CallBack(IAsyncResult ar)
        {
            try
            {
                // EndInvoke rethrows any exception that PostToGateway raised on the worker thread,
                // which sends it to RaiseError; both paths clear _isExecuting before raising their
                // event.
                Return ret =  _invoke.EndInvoke(ar);
                _isExecuting = false;
                RaiseComplete(ret,_action);
            }
            catch (Exception ex)
            {
                _isExecuting = false;
                RaiseError(ex, _action);
            }
        }

        public override ActionTypes ActionType
        {
            get {
                return _action.ActionType; 
            } 
        }
    }
}
