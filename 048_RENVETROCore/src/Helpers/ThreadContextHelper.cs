/*
 * Queues an action onto the WPF UI thread without waiting for it.
 */
using System.Windows;

namespace RENVETRO.Core.Helpers;

public static class ThreadContextHelper
{
  public static void RunInUi(Action action) =>
    Task.Run(() =>
      Application.Current.Dispatcher.Invoke(
        action.Invoke));
}
