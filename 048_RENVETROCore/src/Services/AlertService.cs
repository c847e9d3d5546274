/*
 * Keeps an observable list of alerts and removes each one five seconds after it is added, unless
 * its timer is paused. Every public method moves onto the application's dispatcher, calling
 * directly when already on that thread and through a blocking Invoke otherwise. Each method does
 * nothing when there is no current application. As a result, the list and the timers are only
 * touched on the dispatcher thread. Each alert gets a DispatcherTimer, keyed by its Id, whose tick
 * removes it. Pausing stops the timer and resuming restarts the full interval.
 */
namespace RENVETRO.Core.Services
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Windows;
    using System.Windows.Threading;
    using RENVETRO.Services.Interfaces.DialogService;

    public sealed class AlertService : IAlertService
    {
        private static readonly TimeSpan AutoDismissDelay = TimeSpan.FromSeconds(5);
        /// <summary>
        /// Holds one timer per alert Id; the entry goes away when the alert is removed.
        /// </summary>
        private readonly Dictionary<Guid, DispatcherTimer> _timers = new();

        /// <summary>
        /// Changed only on the dispatcher thread, so views bound to it are updated on that thread.
        /// </summary>
        public ObservableCollection<AlertItem> Alerts { get; } = new();

        public void AddAlert(AlertItem alert)
        {
            var dispatcher = Application.Current?.Dispatcher;
            // Without a current application there is no dispatcher to use, so the alert is
            // dropped.
            if (dispatcher is null)
            {
                return;
            }

            if (dispatcher.CheckAccess())
            {
                AddAlertInternal(alert, dispatcher);
                return;
            }

            // Invoke blocks the calling thread until the alert has been added.
            dispatcher.Invoke(() => AddAlertInternal(alert, dispatcher));
        }

        public void RemoveAlert(Guid alertId)
        {
            var dispatcher = Application.Current?.Dispatcher;
            if (dispatcher is null)
            {
                return;
            }

            if (dispatcher.CheckAccess())
            {
                RemoveAlertInternal(alertId);
                return;
            }

            dispatcher.Invoke(() => RemoveAlertInternal(alertId));
        }

        public void PauseAutoDismiss(Guid alertId)
        {
            var dispatcher = Application.Current?.Dispatcher;
            if (dispatcher is null)
            {
                return;
            }

            if (dispatcher.CheckAccess())
            {
                PauseInternal(alertId);
                return;
            }

            dispatcher.Invoke(() => PauseInternal(alertId));
        }

        public void ResumeAutoDismiss(Guid alertId)
        {
            var dispatcher = Application.Current?.Dispatcher;
            if (dispatcher is null)
            {
                return;
            }

            if (dispatcher.CheckAccess())
            {
                ResumeInternal(alertId);
                return;
            }

            dispatcher.Invoke(() => ResumeInternal(alertId));
        }

        private void AddAlertInternal(AlertItem alert, Dispatcher dispatcher)
        {
            this.Alerts.Add(alert);

            // Created on the same dispatcher, so Tick runs on the thread that owns Alerts.
            var timer = new DispatcherTimer(DispatcherPriority.Normal, dispatcher)
            {
                Interval = AutoDismissDelay
            };
            // The handler stops its timer first, so each alert's timer fires at most once before
            // removal.
            timer.Tick += (_, _) =>
            {
                timer.Stop();
                RemoveAlertInternal(alert.Id);
            };

            // Indexer assignment, so a repeated Id overwrites the stored entry instead of
            // throwing.
            this._timers[alert.Id] = timer;
            timer.Start();
        }

        private void RemoveAlertInternal(Guid alertId)
        {
            if (this._timers.TryGetValue(alertId, out var timer))
            {
                timer.Stop();
                this._timers.Remove(alertId);
            }

            // Searches from the end and removes only the last alert with this Id. An unknown Id
            // leaves the list unchanged.
            for (var index = this.Alerts.Count - 1; index >= 0; index--)
            {
                if (this.Alerts[index].Id != alertId)
                {
                    continue;
                }

                this.Alerts.RemoveAt(index);
                break;
            }
        }

        private void PauseInternal(Guid alertId)
        {
            // Unknown or already-dismissed Ids are ignored.
            if (!this._timers.TryGetValue(alertId, out var timer))
            {
                return;
            }

            timer.Stop();
        }

        private void ResumeInternal(Guid alertId)
        {
            if (!this._timers.TryGetValue(alertId, out var timer))
            {
                return;
            }

            // Stop then Start restarts the interval from zero, so an alert paused at 4 s still
            // stays a full 5 s after resuming.
            timer.Stop();
            timer.Start();
        }
    }
}
