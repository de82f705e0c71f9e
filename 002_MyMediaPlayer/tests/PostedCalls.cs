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
        private readonly BlockingCollection<Action> calls = new BlockingCollection<Action>();

        public override void Post(SendOrPostCallback d, object state)
        {
            calls.Add(() => d(state));
        }

        /// <summary>
        /// Runs start with this as the thread's context, so that what start begins posts its calls
        /// here, and then gives the thread its own context back.
        /// </summary>
        public void Start(Action start)
        {
            SynchronizationContext context = Current;
            SetSynchronizationContext(this);
            try
            {
                start();
            }
            finally
            {
                SetSynchronizationContext(context);
            }
        }

        /// <summary>
        /// Runs the posted calls as they come until bDone says the end has come, or nothing has
        /// come for 30 seconds.
        /// </summary>
        public void RunUntil(Func<bool> bDone)
        {
            Action call;
            while (!bDone() && calls.TryTake(out call, 30000))
                call();
        }
    }
}
