/*
 * Describes one alert through dependency properties and passes user actions on to an
 * IAlertService, keyed by AlertId. Clicking the action runs ActionCommand, and closing asks the
 * service to remove the alert by its id. Hovering pauses auto-dismiss and leaving resumes it, but
 * only for dismissible alerts. Every service call goes through the AlertService property, so if no
 * service is set, the close and hover handlers do nothing.
 */
using RENVETRO.Services.Interfaces.DialogService;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace RENVETRO.Core.UserControls
{
    /// <summary>
    /// AlertMessage.xaml 的交互逻辑
    /// </summary>
    public partial class AlertMessage : UserControl
    {
        /// <summary>
        /// Defaults to AlertType.Information when nothing is set or bound.
        /// </summary>
        public static readonly DependencyProperty AlertTypeProperty = DependencyProperty.Register("AlertType", typeof(AlertType),
            typeof(AlertMessage), new PropertyMetadata(AlertType.Information));

        public static readonly DependencyProperty TitleProperty = DependencyProperty.Register("Title", typeof(string), typeof(AlertMessage));
        public static readonly DependencyProperty DescriptionProperty = DependencyProperty.Register("Description", typeof(string), typeof(AlertMessage));
        public static readonly DependencyProperty ActionTextProperty = DependencyProperty.Register("ActionText", typeof(string), typeof(AlertMessage));
        public static readonly DependencyProperty ActionCommandProperty = DependencyProperty.Register("ActionCommand", typeof(ICommand), typeof(AlertMessage));
        public static readonly DependencyProperty IsDismissibleProperty = DependencyProperty.Register("IsDismissible", typeof(bool),
            typeof(AlertMessage), new PropertyMetadata(default(bool)));
        /// <summary>
        /// Guid.Empty until set. This id is the only value passed to each service call below, so it
        /// is what links this control to an entry in the service.
        /// </summary>
        public static readonly DependencyProperty AlertIdProperty = DependencyProperty.Register("AlertId", typeof(Guid),
            typeof(AlertMessage), new PropertyMetadata(Guid.Empty));
        public static readonly DependencyProperty AlertServiceProperty = DependencyProperty.Register("AlertService", typeof(IAlertService), typeof(AlertMessage));

        public AlertMessage()
        {
            InitializeComponent();
        }

        public AlertType AlertType
        {
            get { return (AlertType)GetValue(AlertTypeProperty); }
            set { SetValue(AlertTypeProperty, value); }
        }

        public string Title
        {
            get { return (string)GetValue(TitleProperty); }
            set { SetValue(TitleProperty, value); }
        }

        public string Description
        {
            get { return (string)GetValue(DescriptionProperty); }
            set { SetValue(DescriptionProperty, value); }
        }

        public string ActionText
        {
            get { return (string)GetValue(ActionTextProperty); }
            set { SetValue(ActionTextProperty, value); }
        }

        public ICommand ActionCommand
        {
            get { return (ICommand)GetValue(ActionCommandProperty); }
            set { SetValue(ActionCommandProperty, value); }
        }

        public bool IsDismissible
        {
            get { return (bool)GetValue(IsDismissibleProperty); }
            set { SetValue(IsDismissibleProperty, value); }
        }

        public Guid AlertId
        {
            get { return (Guid)GetValue(AlertIdProperty); }
            set { SetValue(AlertIdProperty, value); }
        }

        public IAlertService AlertService
        {
            get { return (IAlertService)GetValue(AlertServiceProperty); }
            set { SetValue(AlertServiceProperty, value); }
        }

        /// <summary>
        /// The pattern match also covers a null ActionCommand, in which case nothing runs. The
        /// command runs only when CanExecute(null) returns true, and both calls pass null as the
        /// parameter.
        /// </summary>
        private void OnActionLinkClick(object sender, RoutedEventArgs e)
        {
            if (this.ActionCommand is ICommand command && command.CanExecute(null))
            {
                command.Execute(null);
            }
        }

        /// <summary>
        /// The null-conditional call skips removal when no AlertService is set. The control only
        /// asks the service and never removes itself.
        /// </summary>
        private void OnCloseClick(object sender, RoutedEventArgs e)
        {
            AlertService?.RemoveAlert(this.AlertId);
        }

        /// <summary>
        /// Enter and leave work as a pair: enter pauses auto-dismiss for this AlertId and leave
        /// resumes it. Both are skipped when IsDismissible is false or no service is set.
        /// </summary>
        private void OnMouseEnter(object sender, MouseEventArgs e)
        {
            if (IsDismissible)
            {
                AlertService?.PauseAutoDismiss(this.AlertId);
            }
        }

        private void OnMouseLeave(object sender, MouseEventArgs e)
        {
            if (IsDismissible)
            {
                AlertService?.ResumeAutoDismiss(this.AlertId);
            }
        }
    }
}
