/*
 * Code-behind for a search box that shows idle content until clicked, then switches to an editing
 * state through the two-way IsEditing property. A mouse press and a release inside the root
 * element together start editing, linked by a private flag. Leaving the element cancels a pending
 * click. Editing ends when the clear action empties SearchText, or when the editable part loses
 * keyboard focus while the text is empty.
 */
using System.Windows;
using System.Windows.Input;
using System.Windows.Media;

namespace RENVETRO.Core.UserControls
{
    public partial class SearchInput
    {
        public static readonly DependencyProperty IdleTextProperty =
            DependencyProperty.Register(nameof(IdleText), typeof(string), typeof(SearchInput),
                new PropertyMetadata(string.Empty));

        public static readonly DependencyProperty PlaceholderProperty =
            DependencyProperty.Register(nameof(Placeholder), typeof(string), typeof(SearchInput),
                new PropertyMetadata("Search"));

        public static readonly DependencyProperty SearchTextProperty =
            DependencyProperty.Register(nameof(SearchText), typeof(string), typeof(SearchInput),
                new FrameworkPropertyMetadata(string.Empty, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public static readonly DependencyProperty IsEditingProperty =
            DependencyProperty.Register(nameof(IsEditing), typeof(bool), typeof(SearchInput),
                new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public static readonly DependencyProperty IconGeometryProperty =
            DependencyProperty.Register(nameof(IconGeometry), typeof(Geometry), typeof(SearchInput),
                new PropertyMetadata(null));

        public static readonly DependencyProperty HasErrorProperty =
            DependencyProperty.Register(nameof(HasError), typeof(bool), typeof(SearchInput),
                new PropertyMetadata(false));

        private bool _pressedInsideRoot;

        public SearchInput()
        {
            InitializeComponent();

            // SetCurrentValue fills in the application's "Search" geometry resource without
            // overriding a local value or binding set later by the host. If no Application exists,
            // or the resource is missing or not a Geometry, the icon stays null.
            if (IconGeometry is null && Application.Current?.TryFindResource("Search") is Geometry defaultIcon)
                SetCurrentValue(IconGeometryProperty, defaultIcon);
        }

        public string IdleText
        {
            get => (string)GetValue(IdleTextProperty);
            set => SetValue(IdleTextProperty, value);
        }

        public string Placeholder
        {
            get => (string)GetValue(PlaceholderProperty);
            set => SetValue(PlaceholderProperty, value);
        }

        public string SearchText
        {
            get => (string)GetValue(SearchTextProperty);
            set => SetValue(SearchTextProperty, value);
        }

        public bool IsEditing
        {
            get => (bool)GetValue(IsEditingProperty);
            set => SetValue(IsEditingProperty, value);
        }

        public Geometry IconGeometry
        {
            get => (Geometry)GetValue(IconGeometryProperty);
            set => SetValue(IconGeometryProperty, value);
        }

        public bool HasError
        {
            get => (bool)GetValue(HasErrorProperty);
            set => SetValue(HasErrorProperty, value);
        }

        // Editing starts on mouse-up, not mouse-down. The _pressedInsideRoot flag makes sure
        // only a press that began inside the border while not editing counts as a click.
        private void OnRootMouseDown(object sender, MouseButtonEventArgs e)
        {
            // Presses made while editing are not recorded, so their matching mouse-up does
            // nothing.
            if (IsEditing)
                return;

            _pressedInsideRoot = true;
        }

        private void OnRootMouseUp(object sender, MouseButtonEventArgs e)
        {
            if (!_pressedInsideRoot)
                return;

            // The flag is cleared before the IsEditing check, so a press never carries over into a
            // later release.
            _pressedInsideRoot = false;

            if (IsEditing)
                return;

            IsEditing = true;
        }

        // Leaving the border cancels a pending click.
        private void OnRootMouseLeave(object sender, MouseEventArgs e)
        {
            _pressedInsideRoot = false;
        }

        private void OnClearClicked(object sender, RoutedEventArgs e)
        {
            // Clearing pushes an empty string back through the two-way SearchText binding and then
            // leaves editing, whether or not the box has focus.
            SearchText = string.Empty;
            IsEditing = false;
        }

        private void OnEditableLostKeyboardFocus(object sender, System.Windows.Input.KeyboardFocusChangedEventArgs e)
        {
            // A non-empty search keeps the control in editing state after focus leaves, so the
            // typed query stays visible.
            if (string.IsNullOrEmpty(SearchText))
                IsEditing = false;
        }
    }
}
