using System;
using System.Threading;

namespace LorleDor.Gateway.ASync
{
    /// <summary>
    /// Waits for a time on a timer thread, then raises ASyncComplete. The owner runs
    /// RunOnComplete with Args from its handler. Cancel ends the wait at once and raises
    /// ASyncComplete; the completion is raised only once.
    /// </summary>
    internal class ASyncWait : ASyncCommand
    {
        private TimeSpan _wait;
        private Delegate _runOnComplete;
        private object[] _args;
        private Timer _timer;
        private int _completed = 0;

        public ASyncWait(TimeSpan T, Delegate RunOnComplete, params object[] args)
        {
            _wait = T < TimeSpan.Zero ? TimeSpan.Zero : T;
            _runOnComplete = RunOnComplete;
            _args = args;
        }

        public override ActionTypes ActionType
        {
            get { return ActionTypes.Waiting; }
        }

        public Delegate RunOnComplete
        {
            get { return _runOnComplete; }
        }

        public object[] Args
        {
            get { return _args; }
        }

        public void Execute()
        {
            _isExecuting = true;
            _timer = new Timer(state => Complete(), null, _wait, TimeSpan.FromMilliseconds(-1));
        }

        public void Cancel()
        {
            Complete();
        }

        private void Complete()
        {
            if (Interlocked.Exchange(ref _completed, 1) == 1) return;
            if (_timer != null) _timer.Dispose();
            _isExecuting = false;
            RaiseComplete(null, null);
        }
    }
}
