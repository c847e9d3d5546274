using Prism.Events;
using System.Windows;

namespace RENVETRO.Core.Helpers;

public static class EventAggregatorExtensions
{
  /// <summary>
  /// Subscribes the specified action.
  /// </summary>
  /// <param name="eventAggregator">The event aggregator.</param>
  /// <param name="action">The action.</param>
  /// <returns></returns>
  public static SubscriptionToken SubscribeWithUiSyncContext<TEvent, TPayload>(this IEventAggregator eventAggregator,
    Action<TPayload> action)
    where TEvent : PubSubEvent<TPayload>, new()
  {
    // Passing true keeps a strong reference, so the subscriber stays alive until the token is
    // disposed, for example through RegisterEvent. The handler always runs on the UI thread,
    // whatever thread published.
    var returnToken =
      eventAggregator.GetEvent<TEvent>().Subscribe(action, ThreadOption.UIThread, true, null);
    return returnToken;
  }
}
