/*
 * Bindable settings for an empty-state display: a layout option, a message, and an optional button
 * with its text and command. All state lives in dependency properties, and the class has no logic
 * beyond InitializeComponent.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace RENVETRO.Core.UserControls
{
    /// <summary>
    /// EmptyStateUserControl.xaml 的交互逻辑
    /// </summary>
    public partial class EmptyStateUserControl : UserControl
    {
        /// <summary>
        /// Defaults apply when nothing is set or bound: Option is EmptyStateOption.Simple, Text is
        /// "No Data", ShowButton is false and ButtonText is "Text".
        /// </summary>
        public static readonly DependencyProperty OptionProperty = DependencyProperty.Register("Option", typeof(EmptyStateOption), typeof(EmptyStateUserControl),
            new PropertyMetadata(EmptyStateOption.Simple));
        public static readonly DependencyProperty TextProperty = DependencyProperty.Register("Text", typeof(string), typeof(EmptyStateUserControl),
            new PropertyMetadata("No Data"));
        /// <summary>
        /// False by default. ButtonText and ButtonCommand are separate properties, so turning this
        /// on does not give the button a command by itself.
        /// </summary>
        public static readonly DependencyProperty ShowButtonProperty = DependencyProperty.Register("ShowButton", typeof(bool), typeof(EmptyStateUserControl),
            new PropertyMetadata(false));
        public static readonly DependencyProperty ButtonTextProperty = DependencyProperty.Register("ButtonText", typeof(string), typeof(EmptyStateUserControl),
            new PropertyMetadata("Text"));
        /// <summary>
        /// Registered without metadata, so the command is null unless it is bound or assigned.
        /// </summary>
        public static readonly DependencyProperty ButtonCommandProperty = DependencyProperty.Register("ButtonCommand", typeof(ICommand), typeof(EmptyStateUserControl));

        public EmptyStateUserControl()
        {
            InitializeComponent();
        }

        public EmptyStateOption Option
        {
            get { return (EmptyStateOption)GetValue(OptionProperty); }
            set { SetValue(OptionProperty, value); }
        }

        public string Text
        {
            get { return (string)GetValue(TextProperty); }
            set { SetValue(TextProperty, value); }
        }

        public bool ShowButton
        {
            get { return (bool)GetValue(ShowButtonProperty); }
            set { SetValue(ShowButtonProperty, value); }
        }

        public string ButtonText
        {
            get { return (string)GetValue(ButtonTextProperty); }
            set { SetValue(ButtonTextProperty, value); }
        }

        public ICommand ButtonCommand
        {
            get { return (ICommand)GetValue(ButtonCommandProperty); }
            set { SetValue(ButtonCommandProperty, value); }
        }
    }
}
