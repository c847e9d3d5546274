/*
 * Attached property that opens an element's ContextMenu on a left mouse button release. Turning it
 * on subscribes HandleLeftClick to PreviewMouseUp, and that handler hands the element's
 * DataContext to the menu, places the menu at the element and opens it. Unloaded detaches the
 * click and unload handlers, and Loaded attaches them again while the property is still true. Each
 * subscription is preceded by a removal of the same static handler, so repeated changes or reloads
 * leave only one subscription.
 */
namespace RENVETRO.Core.Helpers.AttachedProperties
{
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Input;

    public static class ContextMenuExtra
    {
        /// <summary>
        /// Defaults to false, so nothing is attached until an element sets it to true.
        /// </summary>
        public static readonly DependencyProperty UseLeftButtonProperty = DependencyProperty.RegisterAttached("UseLeftButton", typeof(bool), typeof(ContextMenuExtra), new PropertyMetadata(false, OnUseLeftButtonChanged));

        [AttachedPropertyBrowsableForType(typeof(FrameworkElement))]
        public static bool GetUseLeftButton(FrameworkElement obj)
        {
            return (bool)obj.GetValue(UseLeftButtonProperty);
        }

        public static void SetUseLeftButton(FrameworkElement obj, bool value)
        {
            obj.SetValue(UseLeftButtonProperty, value);
        }

        private static void OnUseLeftButtonChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            // Non-FrameworkElement targets are ignored because the handlers below need its events.
            if (e.NewValue is not bool value || d is not FrameworkElement control)
            {
                return;
            }

            if (value)
            {
                // Removing before adding keeps a single subscription when true is set more than
                // once.
                control.PreviewMouseUp -= HandleLeftClick;
                control.PreviewMouseUp += HandleLeftClick;
            }
            else
            {
                control.PreviewMouseUp -= HandleLeftClick;
            }

            // The handlers are removed on Unloaded and attached again on Loaded, so an element
            // loaded again still opens on left click.
            control.Unloaded -= FrameworkElement_Unloaded;
            control.Unloaded += FrameworkElement_Unloaded;
            control.Loaded -= FrameworkElement_Loaded;
            // Loaded stays subscribed even after the value turns false; FrameworkElement_Loaded
            // reads the property and then does nothing.
            control.Loaded += FrameworkElement_Loaded;
        }

        private static void FrameworkElement_Loaded(object sender, RoutedEventArgs e)
        {
            // Only reattaches while the property is still true at load time.
            if (sender is not FrameworkElement control || !GetUseLeftButton(control))
            {
                return;
            }

            control.PreviewMouseUp -= HandleLeftClick;
            control.PreviewMouseUp += HandleLeftClick;
            control.Unloaded -= FrameworkElement_Unloaded;
            control.Unloaded += FrameworkElement_Unloaded;
        }

        private static void HandleLeftClick(object sender, MouseButtonEventArgs e)
        {
            // Only a left-button release on an element that has a ContextMenu opens it; other
            // buttons are ignored here.
            if (e.ChangedButton != MouseButton.Left || sender is not FrameworkElement el || el.ContextMenu is not { } cm)
            {
                return;
            }

            // The menu is opened directly through IsOpen, so its DataContext and PlacementTarget
            // are set by hand first.
            cm.DataContext = el.DataContext;
            cm.PlacementTarget = el;
            cm.IsOpen = true;
        }

        private static void FrameworkElement_Unloaded(object sender, RoutedEventArgs e)
        {
            if (sender is not FrameworkElement control)
            {
                return;
            }

            // Loaded is left subscribed so a later reload can attach these handlers again.
            control.Unloaded -= FrameworkElement_Unloaded;
            control.PreviewMouseUp -= HandleLeftClick;
        }
    }
}
