/*
 * Runs an async action over and over on a long-running task, waiting delay milliseconds (400 by
 * default) after each run, until the token is cancelled.
 */
namespace RENVETRO.Core.Helpers
{
    using System;
    using System.Threading;
    using System.Threading.Tasks;

    public static class UiHelpers
    {
        public static Task ActionRepeaterAsync(Func<Task> action, CancellationToken cancellationToken, int delay = 400)
        {
            // Unwrap makes the returned task stand for the whole loop rather than the outer
            // Task<Task>. If the token is cancelled during Task.Delay, the task ends as canceled.
            return Task.Factory.StartNew(
                (async () =>
                {
                    while (!cancellationToken.IsCancellationRequested)
                    {
                        // The action gets no token, so cancellation is only noticed between runs
                        // and during the delay.
                        await action();
                        await Task.Delay(delay, cancellationToken).ConfigureAwait(false);
                    }
                }),
                cancellationToken, TaskCreationOptions.LongRunning, TaskScheduler.Default).Unwrap();
        }
    }
}
