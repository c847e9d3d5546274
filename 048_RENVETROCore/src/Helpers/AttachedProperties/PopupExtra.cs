/*
 * Adds two Popup behaviours, each turned on by a bool attached property that wires Opened and
 * Closed handlers. KeepInSyncWithTarget hooks the placement target's LayoutUpdated while the popup
 * is open. It nudges HorizontalOffset so that placement is recomputed. CloseOnOutsideClick creates
 * an OutsideClickCloser per popup that listens on the hosting Window. It closes the popup on a
 * mouse press outside the placement target, or when the window deactivates. Per-popup state, the
 * cached layout handler and the closer, is kept in private attached properties.
 */
using System;
using System.Windows;
using System.Windows.Controls.Primitives;
using System.Windows.Media;

namespace RENVETRO.Core.Helpers.AttachedProperties
{
    /// <summary>
    /// Extra attached properties for <see cref="Popup"/>.
    /// </summary>
    public static class PopupExtra
    {
        /// <summary>
        /// When true, the popup keeps its horizontal offset in sync with its placement target,
        /// re-running placement whenever the target's layout changes.
        /// </summary>
        public static readonly DependencyProperty KeepInSyncWithTargetProperty =
            DependencyProperty.RegisterAttached(
                "KeepInSyncWithTarget",
                typeof(bool),
                typeof(PopupExtra),
                new PropertyMetadata(false, OnKeepInSyncWithTargetChanged));

        [AttachedPropertyBrowsableForType(typeof(Popup))]
        public static bool GetKeepInSyncWithTarget(Popup obj)
        {
            return (bool)obj.GetValue(KeepInSyncWithTargetProperty);
        }

        public static void SetKeepInSyncWithTarget(Popup obj, bool value)
        {
            obj.SetValue(KeepInSyncWithTargetProperty, value);
        }

        private static void OnKeepInSyncWithTargetChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (d is not Popup popup) return;

            // The handlers are removed before being added, so setting true twice still leaves one
            // subscription each.
            popup.Opened -= OnPopupOpenedForLayout;
            popup.Closed -= OnPopupClosedForLayout;
            if (e.NewValue is bool b && b)
            {
                popup.Opened += OnPopupOpenedForLayout;
                popup.Closed += OnPopupClosedForLayout;
                // A popup that is already open never raises Opened for this setting, so the layout
                // hook is attached here right away.
                if (popup.IsOpen) AttachLayoutHandler(popup);
            }
            else
            {
                DetachLayoutHandler(popup);
            }
        }

        private static void OnPopupOpenedForLayout(object? sender, EventArgs e)
        {
            if (sender is Popup p) AttachLayoutHandler(p);
        }

        private static void OnPopupClosedForLayout(object? sender, EventArgs e)
        {
            if (sender is Popup p) DetachLayoutHandler(p);
        }

        /// <summary>
        /// Caches one handler per popup. LayoutUpdated removal needs the same delegate instance
        /// that was added.
        /// </summary>
        private static readonly DependencyProperty LayoutHandlerProperty =
            DependencyProperty.RegisterAttached("LayoutHandler", typeof(EventHandler), typeof(PopupExtra));

        private static void AttachLayoutHandler(Popup popup)
        {
            var target = popup.PlacementTarget;
            // With no PlacementTarget there is nothing to follow, and no handler is created.
            if (target is null) return;

            var handler = GetLayoutHandler(popup);
            // Removing before adding keeps repeated Opened events from subscribing the same
            // handler more than once.
            target.LayoutUpdated -= handler;
            target.LayoutUpdated += handler;
        }

        private static void DetachLayoutHandler(Popup popup)
        {
            if (popup.GetValue(LayoutHandlerProperty) is EventHandler handler)
            {
                // The handler is removed from the popup's current PlacementTarget. The cached
                // handler is then cleared, so the next attach creates a fresh one.
                if (popup.PlacementTarget is UIElement target)
                    target.LayoutUpdated -= handler;
            }
            popup.ClearValue(LayoutHandlerProperty);
        }

        private static EventHandler GetLayoutHandler(Popup popup)
        {
            if (popup.GetValue(LayoutHandlerProperty) is EventHandler existing) return existing;

            // Wiggle the offset a bit to trigger re-placement, then restore it, to keep the
            // popup glued to its target as the target's layout changes.
            EventHandler handler = (_, _) =>
            {
                // LayoutUpdated can fire while the popup is closed. The nudge runs only while it
                // is open.
                if (!popup.IsOpen) return;
                var x = popup.HorizontalOffset;
                // For an offset of 10, the value goes to 11 and back to 10, so the popup is
                // re-placed with no net change in offset.
                popup.SetCurrentValue(Popup.HorizontalOffsetProperty, x + 1);
                popup.SetCurrentValue(Popup.HorizontalOffsetProperty, x);
            };
            popup.SetCurrentValue(LayoutHandlerProperty, handler);
            return handler;
        }

        /// <summary>
        /// When true, a click anywhere outside the popup (other than on its placement target)
        /// closes it - matching the behavior of a native context menu.
        /// </summary>
        public static readonly DependencyProperty CloseOnOutsideClickProperty =
            DependencyProperty.RegisterAttached(
                "CloseOnOutsideClick",
                typeof(bool),
                typeof(PopupExtra),
                new PropertyMetadata(false, OnCloseOnOutsideClickChanged));

        [AttachedPropertyBrowsableForType(typeof(Popup))]
        public static bool GetCloseOnOutsideClick(Popup obj)
        {
            return (bool)obj.GetValue(CloseOnOutsideClickProperty);
        }

        public static void SetCloseOnOutsideClick(Popup obj, bool value)
        {
            obj.SetValue(CloseOnOutsideClickProperty, value);
        }

        /// <summary>
        /// Holds the popup's OutsideClickCloser, so that Opened, Closed and turning the property
        /// off all work on the same instance.
        /// </summary>
        private static readonly DependencyProperty CloserProperty =
            DependencyProperty.RegisterAttached("Closer", typeof(OutsideClickCloser), typeof(PopupExtra));

        private sealed class OutsideClickCloser
        {
            private readonly Popup _popup;
            private readonly Window _window;
            /// <summary>
            /// This guard makes Attach and Detach idempotent, so repeated Opened or Closed events
            /// never double the window handlers.
            /// </summary>
            private bool _attached;

            public OutsideClickCloser(Popup popup, Window window)
            {
                _popup = popup;
                _window = window;
            }

            public void Attach()
            {
                if (_attached) return;
                _attached = true;
                // Passing true for handledEventsToo means the closer still sees presses that a
                // control inside the window has already handled.
                _window.AddHandler(UIElement.PreviewMouseDownEvent,
                    new System.Windows.Input.MouseButtonEventHandler(OnWindowPreviewMouseDown), true);
                _window.Deactivated += OnWindowDeactivated;
            }

            public void Detach()
            {
                if (!_attached) return;
                _attached = false;
                _window.RemoveHandler(UIElement.PreviewMouseDownEvent,
                    new System.Windows.Input.MouseButtonEventHandler(OnWindowPreviewMouseDown));
                _window.Deactivated -= OnWindowDeactivated;
            }

            private void OnWindowPreviewMouseDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
            {
                // Presses on the placement target or anything beneath it are ignored, which leaves
                // the target free to toggle the popup itself.
                if (!_popup.IsOpen) return;
                var target = _popup.PlacementTarget;
                if (target is not null && e.OriginalSource is DependencyObject src && IsAncestorOrSelf(src, target))
                    return;
                _popup.SetCurrentValue(Popup.IsOpenProperty, false);
            }

            private void OnWindowDeactivated(object? sender, EventArgs e)
            {
                // Switching to another window closes the popup even without a click.
                _popup.SetCurrentValue(Popup.IsOpenProperty, false);
            }

            private static bool IsAncestorOrSelf(DependencyObject candidate, DependencyObject target)
            {
                while (candidate is not null)
                {
                    if (candidate == target) return true;
                    // Visual and Visual3D nodes climb the visual tree, and other elements climb
                    // the logical tree. The walk ends at the root, where the parent is null.
                    candidate = candidate is Visual || candidate is System.Windows.Media.Media3D.Visual3D
                        ? System.Windows.Media.VisualTreeHelper.GetParent(candidate)
                        : LogicalTreeHelper.GetParent(candidate);
                }
                return false;
            }
        }

        private static void OnCloseOnOutsideClickChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (d is not Popup popup) return;

            popup.Opened -= OnPopupOpenedForClose;
            popup.Closed -= OnPopupClosedForClose;
            if (e.NewValue is bool b && b)
            {
                popup.Opened += OnPopupOpenedForClose;
                popup.Closed += OnPopupClosedForClose;
                // As with layout syncing, an already-open popup gets its closer attached
                // immediately instead of waiting for Opened.
                if (popup.IsOpen) GetOrCreateCloser(popup)?.Attach();
            }
            else
            {
                // Turning the property off also detaches the closer and drops it, so a later true
                // builds a new one.
                if (popup.GetValue(CloserProperty) is OutsideClickCloser closer)
                {
                    closer.Detach();
                    popup.ClearValue(CloserProperty);
                }
            }
        }

        private static void OnPopupOpenedForClose(object? sender, EventArgs e)
        {
            if (sender is Popup p) GetOrCreateCloser(p)?.Attach();
        }

        private static void OnPopupClosedForClose(object? sender, EventArgs e)
        {
            // On Closed the closer is detached but kept, and the next Opened reattaches that same
            // instance.
            if (sender is Popup p && p.GetValue(CloserProperty) is OutsideClickCloser closer)
                closer.Detach();
        }

        private static OutsideClickCloser? GetOrCreateCloser(Popup popup)
        {
            if (popup.GetValue(CloserProperty) is OutsideClickCloser existing) return existing;
            // A popup with no hosting Window gets no closer, so outside-click closing does nothing
            // for it.
            var window = Window.GetWindow(popup);
            if (window is null) return null;
            var closer = new OutsideClickCloser(popup, window);
            popup.SetCurrentValue(CloserProperty, closer);
            return closer;
        }
    }
}
