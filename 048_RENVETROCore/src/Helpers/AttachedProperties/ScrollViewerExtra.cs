/*
 * Lets the mouse wheel pass through a ScrollViewer whose vertical scroll bar is Disabled. Setting
 * the property subscribes PreviewMouseWheel. The handler marks the event handled and raises a
 * fresh MouseWheel event, with the same device, timestamp and delta, on the viewer's visual
 * parent.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;

namespace RENVETRO.Core.Helpers.AttachedProperties
{
    /// <summary>
    /// Extra attached properties for <see cref="ScrollViewer"/>.
    /// </summary>
    public static class ScrollViewerExtra
    {
        /// <summary>
        /// When set, a vertical mouse wheel over a ScrollViewer with
        /// <see cref="ScrollBarVisibility.Disabled"/> is forwarded to the parent.
        /// </summary>
        public static readonly DependencyProperty BubbleMouseWheelWhenDisabledProperty =
            DependencyProperty.RegisterAttached(
                "BubbleMouseWheelWhenDisabled",
                typeof(bool),
                typeof(ScrollViewerExtra),
                new PropertyMetadata(false, OnBubbleMouseWheelWhenDisabledChanged));

        [AttachedPropertyBrowsableForType(typeof(ScrollViewer))]
        public static bool GetBubbleMouseWheelWhenDisabled(ScrollViewer element)
        {
            return (bool)element.GetValue(BubbleMouseWheelWhenDisabledProperty);
        }

        public static void SetBubbleMouseWheelWhenDisabled(ScrollViewer element, bool value)
        {
            element.SetValue(BubbleMouseWheelWhenDisabledProperty, value);
        }

        private static void OnBubbleMouseWheelWhenDisabledChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (d is not ScrollViewer sv) return;

            // Removing before adding keeps repeated true assignments from stacking handlers, and
            // false leaves none attached.
            sv.PreviewMouseWheel -= OnPreviewMouseWheel;
            if (e.NewValue is bool b && b)
            {
                sv.PreviewMouseWheel += OnPreviewMouseWheel;
            }
        }

        private static void OnPreviewMouseWheel(object sender, MouseWheelEventArgs e)
        {
            if (sender is not ScrollViewer sv) return;
            // Only the vertical setting is checked. A viewer with vertical Auto, Visible or Hidden
            // keeps its wheel input even when horizontal scrolling is Disabled.
            if (sv.VerticalScrollBarVisibility != ScrollBarVisibility.Disabled) return;

            // Marking the event handled keeps this viewer from consuming the wheel. A delta of 120
            // reaches the parent unchanged.
            e.Handled = true;
            // If there is no visual parent, the event is still marked handled but nothing is
            // raised.
            var parent = VisualTreeHelper.GetParent(sv) as UIElement;
            parent?.RaiseEvent(new MouseWheelEventArgs(e.MouseDevice, e.Timestamp, e.Delta)
            {
                RoutedEvent = UIElement.MouseWheelEvent,
                Source = sender
            });
        }
    }
}
