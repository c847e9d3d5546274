/*
 * Base for the view models: it holds the injected config, options, Modbus, dialog, logging and
 * event services, and it tracks event subscriptions so they are disposed on Destroy or
 * finalization. It also refreshes the availability of the listed commands. The constructor does
 * not call Initialize, so subclasses must call it; Initialize subscribes events before building
 * commands.
 */
using Microsoft.Extensions.Logging;
using RENVETRO.Services.Interfaces.ConfigService;
using RENVETRO.Services.Interfaces.Modbus;
using RENVETRO.Services.Interfaces.OptionsService;
using Prism.Events;
using Prism.Mvvm;
using Prism.Navigation;
using Prism.Services.Dialogs;
using System.ComponentModel;
using System.Windows;
using System.Windows.Input;

namespace RENVETRO.Core.Mvvm
{
  public abstract class ViewModelBase : BindableBase, IDestructible
  {
    protected readonly IConfigProvider ConfigProvider;
    protected readonly IOptionsProvider OptionsProvider;
    protected readonly IModbusProvider ModbusProvider;
    protected IDialogService DialogService;
    protected readonly ILogger LoggerService;

    /// <summary>
    /// The list is never cleared, so a second Destroy disposes the same tokens again.
    /// </summary>
    private readonly List<SubscriptionToken> _events = new();

    [Browsable(false)]
    protected IEventAggregator EventAggregator { get; }
    /// <summary>
    /// Only commands added here are refreshed by UpdateCommandExecutiveStatus.
    /// </summary>
    protected readonly List<ICommand> CommandsList = new();

    protected ViewModelBase(
      IEventAggregator eventAggregator,
      IConfigProvider configProvider,
      IOptionsProvider optionsProvider,
      IModbusProvider modBusProvider,
      IDialogService dialogService,
      ILogger loggerService)
    {
      ConfigProvider = configProvider;
      OptionsProvider = optionsProvider;
      ModbusProvider = modBusProvider;
      DialogService = dialogService;
      LoggerService = loggerService;

      EventAggregator = eventAggregator;
    }

    protected virtual void Initialize()
    {
      DefineEvents();
      DefineCommands();
    }

    /// <summary>
    /// Use this methode to subscribe an event to the eventaggregator. Event will automatically be unsubscribed upon destroy of the containing viewmodel.
    /// </summary>
    /// <param name="token"></param>
    protected void RegisterEvent(SubscriptionToken token)
    {
      _events.Add(token);
    }

    protected virtual void UndefineEvents()
    {
      foreach (var token in _events)
      {
        token?.Dispose();
      }
    }

    /// <summary>
    /// Initialize relevant commands upon viewmodel initialization
    /// </summary>
    protected abstract void DefineCommands();

    /// <summary>
    /// Register relevant events upon viewmodel initialization
    /// </summary>
    protected abstract void DefineEvents();

    /// <summary>
    /// Calls the virtual Destroy, so subclass overrides also run on the finalizer thread.
    /// </summary>
    ~ViewModelBase()
    {
      Destroy();
    }

    public virtual void Destroy()
    {
      UndefineEvents();
    }

    protected void UpdateCommandExecutiveStatus()
    {
      foreach (var command in CommandsList)
      {
        // True only on the dispatcher's own thread; with no Application the value is null, and the
        // null checks in the else branch turn the refresh into a no-op.
        var _ = Application.Current?.Dispatcher?.CheckAccess();
        if (_ is true)
        {
          // Only a public parameterless RaiseCanExecuteChanged is found by reflection; commands
          // without one are skipped.
          command.GetType().GetMethod("RaiseCanExecuteChanged", Type.EmptyTypes)?.Invoke(command, null);
        }
        else
        {
          // Invoke blocks the calling thread until the UI thread has raised the event.
          Application.Current?.Dispatcher?.Invoke((Action) (() => command.GetType().GetMethod("RaiseCanExecuteChanged", Type.EmptyTypes)?.Invoke(command, null)));
        }
      }
    }
  }
}
