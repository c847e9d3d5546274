/*
 * Exposes a text value that binds two-way by default, a flag for whether an edit is in progress,
 * and commands to start, finish and cancel an edit. All of these are dependency properties for
 * markup to bind. When a TextBox sender changes visibility, the handler focuses it and moves the
 * caret to the end. A separate static class registers an attached BorderThickness limited to this
 * control.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace RENVETRO.Core.UserControls
{
    /// <summary>
    /// EditableTextBlock.xaml 的交互逻辑
    /// </summary>
    public partial class EditableTextBlock : UserControl
    {
        public static readonly DependencyProperty CancelEditingCommandProperty = DependencyProperty.Register("CancelEditingCommand",
            typeof(ICommand), typeof(EditableTextBlock));
        public static readonly DependencyProperty FinishEditingCommandProperty = DependencyProperty.Register("FinishEditingCommand",
            typeof(ICommand), typeof(EditableTextBlock));
        /// <summary>
        /// Defaults to false. Nothing in this class sets it, so it changes only through a binding
        /// or an outside assignment.
        /// </summary>
        public static readonly DependencyProperty IsEditingInProgressProperty = DependencyProperty.Register("IsEditingInProgress",
            typeof(bool), typeof(EditableTextBlock), new PropertyMetadata(false));
        public static readonly DependencyProperty StartEditingCommandProperty = DependencyProperty.Register("StartEditingCommand",
            typeof(ICommand), typeof(EditableTextBlock));
        /// <summary>
        /// BindsTwoWayByDefault lets a plain binding on Text write edits back to its source without
        /// Mode=TwoWay. The default value is an empty string.
        /// </summary>
        public static readonly DependencyProperty TextProperty = DependencyProperty.Register("Text", typeof(string), typeof(EditableTextBlock),
            new FrameworkPropertyMetadata(string.Empty, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public EditableTextBlock()
        {
            InitializeComponent();
        }

        public ICommand CancelEditingCommand
        {
            get { return (ICommand)GetValue(CancelEditingCommandProperty); }
            set { SetValue(CancelEditingCommandProperty, value); }
        }

        public ICommand FinishEditingCommand
        {
            get { return (ICommand)GetValue(FinishEditingCommandProperty); }
            set { SetValue(FinishEditingCommandProperty, value); }
        }

        public bool IsEditingInProgress
        {
            get { return (bool)GetValue(IsEditingInProgressProperty); }
            set { SetValue(IsEditingInProgressProperty, value); }
        }

        public ICommand StartEditingCommand
        {
            get { return (ICommand)GetValue(StartEditingCommandProperty); }
            set { SetValue(StartEditingCommandProperty, value); }
        }

        public string Text
        {
            get { return (string)GetValue(TextProperty); }
            set { SetValue(TextProperty, value); }
        }

        /// <summary>
        /// Runs on every visibility change, including when the box is hidden, and ignores senders
        /// that are not a TextBox. Setting CaretIndex to the text length puts the caret after the
        /// last character: for text "abc" the index is 3, so typing appends.
        /// </summary>
        private void EditableArea_IsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            if (!(sender is TextBox textBox))
            {
                return;
            }

            textBox.Focus();
            textBox.CaretIndex = textBox.Text.Length;
        }
    }

    public static class EditableTextBlockExtra
    {
        public static void SetBorderThickness(EditableTextBlock obj, Thickness value)
        {
            obj.SetValue(BorderThicknessProperty, value);
        }

        [AttachedPropertyBrowsableForType(typeof(EditableTextBlock))]
        public static Thickness GetBorderThickness(EditableTextBlock obj)
        {
            return (Thickness)obj.GetValue(BorderThicknessProperty);
        }

        /// <summary>
        /// Owned by EditableTextBlockExtra rather than by the control, with a default of
        /// Thickness(1) on every side. The typed accessors accept only EditableTextBlock targets.
        /// </summary>
        public static readonly DependencyProperty BorderThicknessProperty = DependencyProperty.RegisterAttached("BorderThickness",
            typeof(Thickness), typeof(EditableTextBlockExtra), new PropertyMetadata(new Thickness(1)));
    }
}
