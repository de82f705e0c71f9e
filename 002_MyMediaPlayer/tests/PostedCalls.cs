using System;
using System.Collections.Concurrent;
using System.Threading;

namespace MyMediaPlayer.Net.Tests
{
    /// <summary>
    /// Holds the calls that a worker or a download posts back at its end, for the test's own
    /// thread to run, as the program's message loop does. Mono's control context posts them to the
    /// thread that made the first control, which may be another test's, or the waiting thread.
    /// </summary>
    internal class PostedCalls : SynchronizationContext
    {
        public readonly BlockingCollection<Action> Calls = new BlockingCollection<Action>();

        public override void Post(SendOrPostCallback d, object state)
        {
            Calls.Add(() => d(state));
        }

        /// <summary>
        /// Runs the posted calls as they come until bDone says the end has come, or nothing has
        /// come for 30 seconds.
        /// </summary>
        public void RunUntil(Func<bool> bDone)
        {
            Action call;
            while (!bDone() && Calls.TryTake(out call, 30000))
                call();
        }
    }
}
