/*
 * Holds two bindable dependency properties, a collection of AlertItem values and an IAlertService,
 * for markup that shows the alerts. The class adds no logic beyond InitializeComponent and typed
 * wrappers over GetValue and SetValue.
 */
using RENVETRO.Services.Interfaces.DialogService;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;

namespace RENVETRO.Core.UserControls
{
    /// <summary>
    /// AlertHost.xaml 的交互逻辑
    /// </summary>
    public partial class AlertHost : UserControl
    {
        /// <summary>
        /// Registered without metadata, so this stays null until a collection is assigned or bound.
        /// </summary>
        public static readonly DependencyProperty AlertItemsProperty = DependencyProperty.Register("AlertItems",
            typeof(ObservableCollection<AlertItem>), typeof(AlertHost));

        public static readonly DependencyProperty AlertServiceProperty = DependencyProperty.Register("AlertService", typeof(IAlertService), typeof(AlertHost));

        public AlertHost()
        {
            InitializeComponent();
        }

        public ObservableCollection<AlertItem> AlertItems
        {
            get { return (ObservableCollection<AlertItem>)GetValue(AlertItemsProperty); }
            set { SetValue(AlertItemsProperty, value); }
        }

        public IAlertService AlertService
        {
            get { return (IAlertService)GetValue(AlertServiceProperty); }
            set { SetValue(AlertServiceProperty, value); }
        }
    }
}
