/*
 * Base view model for tabbed screens that gets its tab list from a tab structure provider. On
 * navigation it reads the "Id" and "Mode" parameters into DeviceId and ViewMode. It then asks the
 * provider for the tabs, keyed by the navigation URI's original string, and raises the
 * TabDefinitions change itself, since that property's setter does not notify. Navigating away
 * calls Destroy. The command and event definition hooks are left empty for derived classes.
 */
namespace RENVETRO.Core.Mvvm;

using System.Collections.Generic;
using Microsoft.Extensions.Logging;
using Prism.Events;
using Prism.Regions;
using Prism.Services.Dialogs;
using RENVETRO.Services.Interfaces.ConfigService;
using RENVETRO.Services.Interfaces.Modbus;
using RENVETRO.Services.Interfaces.OptionsService;
using RENVETRO.Services.Interfaces.TabService;

public abstract class TabbedViewModelBase : RegionViewModelBase
{
    private readonly ITabStructureProvider _tabStructureProvider;
    private int _selectedTabIndex;
    private int _deviceId;
    private string _viewMode;

    public TabbedViewModelBase(
        IRegionManager regionManager,
        IEventAggregator eventAggregator,
        IConfigProvider configService,
        IOptionsProvider optionsProvider,
        IModbusProvider modBusProvider,
        IDialogService dialogService,
        ILogger loggerService,
        ITabStructureProvider tabStructureProvider)
        : base(regionManager, eventAggregator, configService, optionsProvider, modBusProvider, dialogService, loggerService)
    {
        this._tabStructureProvider = tabStructureProvider;

        // Runs inside the constructor, so it comes before the body of any derived class
        // constructor.
        this.Initialize();
    }

    /// <summary>
    /// Stays null until the first OnNavigatedTo call.
    /// </summary>
    public IReadOnlyList<TabDefinition> TabDefinitions { get; private set; }

    public int SelectedTabIndex
    {
        get => this._selectedTabIndex;
        set => this.SetProperty(ref this._selectedTabIndex, value);
    }

    public int DeviceId
    {
        get => this._deviceId;
        private set => this.SetProperty(ref this._deviceId, value);
    }

    public string ViewMode
    {
        get => this._viewMode;
        private set => this.SetProperty(ref this._viewMode, value);
    }

    public override void OnNavigatedTo(NavigationContext navigationContext)
    {
        this.DeviceId = navigationContext.Parameters.GetValue<int>("Id");
        this.ViewMode = navigationContext.Parameters.GetValue<string>("Mode");

        // The URI text exactly as it was requested is the key the provider looks tabs up by.
        var viewModelName = navigationContext.Uri.OriginalString;

        this.TabDefinitions = this._tabStructureProvider.GetTabStructure(viewModelName);
        // A plain auto-property raises nothing on its own, so the notification is sent here.
        this.RaisePropertyChanged(nameof(this.TabDefinitions));
    }

    public override void OnNavigatedFrom(NavigationContext navigationContext)
    {
        this.Destroy();
    }

    protected override void DefineCommands()
    {
    }

    protected override void DefineEvents()
    {
    }
}
