using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace RENVETRO.Core.Helpers.AttachedProperties
{
    /// <summary>
    /// Extra attached properties for <see cref="ListBoxItem"/>.
    /// </summary>
    public static class ListBoxItemExtra
    {
        /// <summary>
        /// When true, clicking anywhere inside the item toggles its <see cref="ListBoxItem.IsSelected"/>
        /// state - so clicking a selected item deselects it, and clicking an unselected item selects it.
        /// </summary>
        public static readonly DependencyProperty ToggleOnClickProperty =
            DependencyProperty.RegisterAttached(
                "ToggleOnClick",
                typeof(bool),
                typeof(ListBoxItemExtra),
                new PropertyMetadata(false, OnToggleOnClickChanged));

        [AttachedPropertyBrowsableForType(typeof(ListBoxItem))]
        public static bool GetToggleOnClick(ListBoxItem item)
        {
            return (bool)item.GetValue(ToggleOnClickProperty);
        }

        public static void SetToggleOnClick(ListBoxItem item, bool value)
        {
            item.SetValue(ToggleOnClickProperty, value);
        }

        private static void OnToggleOnClickChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (d is not ListBoxItem item) return;

            // Always unsubscribed first so toggling the value on twice never adds the handler
            // twice.
            item.PreviewMouseLeftButtonDown -= OnItemPreviewMouseLeftButtonDown;
            if (e.NewValue is bool b && b)
            {
                item.PreviewMouseLeftButtonDown += OnItemPreviewMouseLeftButtonDown;
            }
        }

        private static void OnItemPreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            if (sender is not ListBoxItem item) return;

            // Runs in the preview phase, before the ListBox's own click handling, so clicking a
            // selected item deselects it.
            item.IsSelected = !item.IsSelected;
            // Marking handled stops the ListBox's own selection logic from reselecting the item or
            // clearing other selections.
            e.Handled = true;
        }
    }
}
