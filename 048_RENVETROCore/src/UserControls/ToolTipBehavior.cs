/*
 * Attached property for ToolTip that, when true, re-centres the tooltip vertically on its target
 * each time it opens. The Opened handler turns off the popup animation and takes the target from
 * the tooltip or from its parent Popup. It then sets VerticalOffset to minus half the sum of the
 * two heights.
 */
namespace RENVETRO.Core.UserControls
{
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Controls.Primitives;
    using System.Windows.Media;

    public static class ToolTipBehavior
    {
        public static readonly DependencyProperty VerticalAutoAdjustPositionProperty = DependencyProperty.RegisterAttached("VerticalAutoAdjustPosition", typeof(bool), typeof(ToolTipBehavior), new PropertyMetadata(false, OnVerticalAutoAdjustPositionChanged));

        public static bool GetVerticalAutoAdjustPosition(DependencyObject obj)
        {
            return (bool)obj.GetValue(VerticalAutoAdjustPositionProperty);
        }

        public static void SetVerticalAutoAdjustPosition(DependencyObject obj, bool value)
        {
            obj.SetValue(VerticalAutoAdjustPositionProperty, value);
        }

        private static void OnVerticalAutoAdjustPositionChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (d is not ToolTip toolTip)
            {
                return;
            }

            // The Opened handler is subscribed on true and removed on false.
            if ((bool)e.NewValue)
            {
                toolTip.Opened += OnToolTipOpened;
            }
            else
            {
                toolTip.Opened -= OnToolTipOpened;
            }
        }

        private static void OnToolTipOpened(object sender, RoutedEventArgs e)
        {
            if (sender is not ToolTip toolTip)
            {
                return;
            }

            // The handler expects the tooltip's visual parent to be its Popup; otherwise the
            // animation step is skipped.
            var popup = VisualTreeHelper.GetParent(toolTip) as Popup;
            if (popup != null)
            {
                popup.PopupAnimation = PopupAnimation.None;
            }

            // The tooltip's own PlacementTarget wins, and the popup's target is the fallback.
            var placementTarget = toolTip.PlacementTarget ?? popup?.PlacementTarget;
            if (placementTarget is not FrameworkElement target)
            {
                // Without a FrameworkElement target there is no height to centre on, so the offset
                // is left unchanged.
                return;
            }

            // Under Bottom placement this lines up both centres. For example, a 40-high tooltip
            // below a 20-high target moves up 30, so its top ends 10 above the target's top.
            toolTip.VerticalOffset = (toolTip.ActualHeight + target.ActualHeight) / -2d;
        }
    }
}
