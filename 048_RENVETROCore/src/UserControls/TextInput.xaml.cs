/*
 * Code-behind for a titled text entry control built around an inner PART_TextBox. Its dependency
 * properties let callers set or bind the title, text, placeholder, help text, length limit and
 * read-only state, which the control's markup presents. Edits in the inner box are re-raised as
 * this control's own bubbling TextChanged event. Clicks on the border and focus landing on the
 * control itself are passed on to the inner box, so the whole control acts as one field. Clear and
 * Focus delegate to the inner box.
 */
namespace RENVETRO.Core.UserControls
{
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Input;

    public partial class TextInput
    {
        public static readonly DependencyProperty TitleProperty = DependencyProperty.Register(nameof(Title), typeof(string), typeof(TextInput));
        /// <summary>
        /// Binds two-way by default, so a binding on Text with no Mode writes edits back to its
        /// source; Journal also marks the value for navigation journaling.
        /// </summary>
        public static readonly DependencyProperty TextProperty = DependencyProperty.Register(nameof(Text), typeof(string), typeof(TextInput),
                                                                                             new FrameworkPropertyMetadata(
                                                                                                 null, FrameworkPropertyMetadataOptions.Journal | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public static readonly DependencyProperty PlaceholderProperty = DependencyProperty.Register(nameof(Placeholder), typeof(string), typeof(TextInput));
        public static readonly DependencyProperty DefaultHelpTextProperty = DependencyProperty.Register(nameof(DefaultHelpText), typeof(string), typeof(TextInput));
        /// <summary>
        /// Defaults to 0.
        /// </summary>
        public static readonly DependencyProperty MaxLengthProperty = DependencyProperty.Register(nameof(MaxLength), typeof(int), typeof(TextInput), new PropertyMetadata(default(int)));
        public static readonly DependencyProperty IsReadOnlyProperty = DependencyProperty.Register(nameof(IsReadOnly), typeof(bool), typeof(TextInput), new PropertyMetadata(default(bool)));
        /// <summary>
        /// Bubbles, so containers can handle TextInput.TextChanged. Handlers receive
        /// TextChangedEventArgs, the same as for a TextBox.
        /// </summary>
        public static readonly RoutedEvent TextChangedEvent = EventManager.RegisterRoutedEvent("TextChanged", RoutingStrategy.Bubble, typeof(TextChangedEventHandler), typeof(TextInput));

        /// <summary>
        /// CLR wrapper so code can subscribe with += like a normal event.
        /// </summary>
        public event TextChangedEventHandler TextChanged
        {
            add => this.AddHandler(TextChangedEvent, value);
            remove => this.RemoveHandler(TextChangedEvent, value);
        }

        public TextInput()
        {
            this.InitializeComponent();
        }

        public string Title
        {
            get => (string)this.GetValue(TitleProperty);
            set => this.SetValue(TitleProperty, value);
        }

        public string Text
        {
            get => (string)this.GetValue(TextProperty);
            set => this.SetValue(TextProperty, value);
        }

        public string Placeholder
        {
            get => (string)this.GetValue(PlaceholderProperty);
            set => this.SetValue(PlaceholderProperty, value);
        }

        public string DefaultHelpText
        {
            get => (string)this.GetValue(DefaultHelpTextProperty);
            set => this.SetValue(DefaultHelpTextProperty, value);
        }

        public int MaxLength
        {
            get => (int)this.GetValue(MaxLengthProperty);
            set => this.SetValue(MaxLengthProperty, value);
        }

        public bool IsReadOnly
        {
            get => (bool)this.GetValue(IsReadOnlyProperty);
            set => this.SetValue(IsReadOnlyProperty, value);
        }

        public void Clear()
        {
            // Clears the inner box; the Text property follows only as far as the markup binds it
            // to the box.
            this.PART_TextBox.Clear();
        }

        /// <summary>
        /// Moves focus straight to the inner box. Because this hides rather than overrides
        /// UIElement.Focus, calls made through a UIElement reference reach the base method instead.
        /// </summary>
        public void Focus()
        {
            this.PART_TextBox.Focus();
        }

        private void PART_TextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            // The new args carry this control's event id together with the original undo action
            // and changes, so listeners see TextInput as the source.
            this.RaiseEvent(new TextChangedEventArgs(TextChangedEvent, e.UndoAction, e.Changes));
        }

        private void PART_Border_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // When the box already has focus, the click passes on untouched so the box can place
            // the caret itself.
            if (this.PART_TextBox.IsKeyboardFocused)
            {
                return;
            }

            this.PART_TextBox.Focus();
            // Marked handled only after focus has been moved by this handler.
            e.Handled = true;
        }

        private void Root_GotFocus(object sender, RoutedEventArgs e)
        {
            // Acts only when the control itself received focus, such as by tabbing onto it, and
            // not for GotFocus bubbling up from the inner box.
            if (!ReferenceEquals(e.OriginalSource, this))
            {
                return;
            }

            this.PART_TextBox.Focus();
            e.Handled = true;
        }
    }
}
