/*
 * Base for view models hosted in regions, adding navigation and IDataErrorInfo validation to
 * ViewModelBase. Subclasses supply the navigation callbacks and the validation texts. Every
 * navigation request is approved by default, and each property set re-announces Error and
 * refreshes command states.
 */
using Microsoft.Extensions.Logging;
using RENVETRO.Services.Interfaces.ConfigService;
using RENVETRO.Services.Interfaces.Modbus;
using RENVETRO.Services.Interfaces.OptionsService;
using Prism.Events;
using Prism.Regions;
using Prism.Services.Dialogs;
using System.ComponentModel;
using System.Data;
using System.Runtime.CompilerServices;

namespace RENVETRO.Core.Mvvm
{
  public abstract class RegionViewModelBase : ViewModelBase, INavigationAware, IConfirmNavigationRequest, IDataErrorInfo
  {
    protected IRegionManager RegionManager { get; private set; }

    public RegionViewModelBase(
      IRegionManager regionManager,
      IEventAggregator eventAggregator,
      IConfigProvider configService,
      IOptionsProvider optionsProvider,
      IModbusProvider modBusProvider,
      IDialogService dialogService,
      ILogger loggerService)
      : base(eventAggregator, configService, optionsProvider, modBusProvider, dialogService, loggerService)
    {
      RegionManager = regionManager;
    }

#region INavigationAware implementation

    public abstract void OnNavigatedFrom(NavigationContext navigationContext);
    public abstract void OnNavigatedTo(NavigationContext navigationContext);
#endregion

#region IConfirmNavigationRequest implementation

    /// <summary>
    /// Approves navigation at once; if the callback throws, the exception is replaced by one naming
    /// the callback method, target region and view URI.
    /// </summary>
    public virtual void ConfirmNavigationRequest(NavigationContext navigationContext, Action<bool> continuationCallback)
    {
      try
      {
        continuationCallback(true);
      }
      catch
      {
        throw new NoNullAllowedException($"Method {continuationCallback.Method.Name} failed to navigate Region {navigationContext.NavigationService.Region.Name} to view {navigationContext.Uri.OriginalString}");
      }
    }
#endregion

#region ViewModelBase implementation
    protected override bool SetProperty<T>(ref T storage, T value, [CallerMemberName] string? propertyName = null)
    {
      // Error is raised only when a value changed and never for Error itself, so bound validation
      // text updates without re-notifying on its own change.
      var _ = base.SetProperty(ref storage, value, propertyName);
      if (_ && propertyName != nameof(Error))
      {
        RaisePropertyChanged(nameof(Error));
      }

      // Runs on every call, even when the value was unchanged, so CanExecute is re-queried after
      // each set.
      UpdateCommandExecutiveStatus();

      return _;
    }
#endregion

    public abstract string Error { get; }
    public abstract string this[string columnName] { get; }

    /// <summary>
    /// Returning false makes Prism create a new view for each navigation rather than reuse an
    /// existing one.
    /// </summary>
    public virtual bool IsNavigationTarget(NavigationContext navigationContext)
    {
      return false;
    }
  }
}
