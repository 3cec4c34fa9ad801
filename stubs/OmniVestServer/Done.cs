// Stand-in servers' helper: the already-finished IAsyncResult with which a stand-in answers the
// Begin/End operations of the contracts it hosts.
using System;
using System.Threading;

namespace StandIn
{
    public sealed class Done : IAsyncResult
    {
        readonly object value;
        public Done(object value, AsyncCallback callback, object state)
        {
            this.value = value; AsyncState = state;
            if (callback != null) callback(this);
        }
        public object AsyncState { get; private set; }
        public WaitHandle AsyncWaitHandle { get { return new ManualResetEvent(true); } }
        public bool CompletedSynchronously { get { return true; } }
        public bool IsCompleted { get { return true; } }
        public static T End<T>(IAsyncResult result) { return (T)((Done)result).value; }
    }
}
