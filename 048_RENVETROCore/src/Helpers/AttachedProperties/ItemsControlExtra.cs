/*
 * Adds two ways to scroll an ItemsControl to an item. AutoScrollNewItemIntoView subscribes to the
 * ItemsSource's CollectionChanged and scrolls to the last added item. ScrollIntoViewItem scrolls
 * to whatever item is assigned. The subscription lives in a per-control AutoScrollState, which is
 * rebuilt on Loaded, torn down on Unloaded, and re-targeted whenever ItemsSource is replaced. Both
 * features end in BringItemIntoView, which defers to the dispatcher and, if needed, waits for
 * containers to be generated.
 */
using System;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Threading;

namespace RENVETRO.Core.Helpers.AttachedProperties
{
    /// <summary>
    /// Extra attached properties for <see cref="ItemsControl"/>.
    /// </summary>
    public static class ItemsControlExtra
    {
        /// <summary>
        /// When set to true, automatically scrolls newly added items into view.
        /// </summary>
        public static readonly DependencyProperty AutoScrollNewItemIntoViewProperty =
            DependencyProperty.RegisterAttached(
                "AutoScrollNewItemIntoView",
                typeof(bool),
                typeof(ItemsControlExtra),
                new PropertyMetadata(false, OnAutoScrollNewItemIntoViewChanged));

        [AttachedPropertyBrowsableForType(typeof(ItemsControl))]
        public static bool GetAutoScrollNewItemIntoView(ItemsControl element)
        {
            return (bool)element.GetValue(AutoScrollNewItemIntoViewProperty);
        }

        public static void SetAutoScrollNewItemIntoView(ItemsControl element, bool value)
        {
            element.SetValue(AutoScrollNewItemIntoViewProperty, value);
        }

        private static void OnAutoScrollNewItemIntoViewChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (d is not ItemsControl ic) return;

            // Tearing down first keeps handlers from stacking when the value is set repeatedly,
            // and leaves nothing attached when it turns false.
            DetachAutoScroll(ic);
            ic.Loaded -= OnAutoScrollLoaded;
            ic.Unloaded -= OnAutoScrollUnloaded;

            if (e.NewValue is bool b && b)
            {
                AttachAutoScroll(ic);
                ic.Loaded += OnAutoScrollLoaded;
                ic.Unloaded += OnAutoScrollUnloaded;
            }
        }

        /// <summary>
        /// The collection handler's closure captures the control, so detaching on unload stops the
        /// source's event from referencing it.
        /// </summary>
        private static void OnAutoScrollUnloaded(object sender, RoutedEventArgs e)
        {
            if (sender is ItemsControl ic) DetachAutoScroll(ic);
        }

        private static void OnAutoScrollLoaded(object sender, RoutedEventArgs e)
        {
            // Loaded can fire again after an Unloaded, so the state is rebuilt here, but only
            // while the property is still true.
            if (sender is not ItemsControl ic || !GetAutoScrollNewItemIntoView(ic)) return;
            DetachAutoScroll(ic);
            AttachAutoScroll(ic);
        }

        /// <summary>
        /// Holds each control's own AutoScrollState so that detaching can remove exactly the
        /// delegates that were added.
        /// </summary>
        private static readonly DependencyProperty AutoScrollStateProperty =
            DependencyProperty.RegisterAttached("AutoScrollState", typeof(AutoScrollState), typeof(ItemsControlExtra));

        /// <summary>
        /// SubscribedSource records which collection currently carries CollectionHandler, so that
        /// it can be unsubscribed after ItemsSource has moved on.
        /// </summary>
        private sealed class AutoScrollState
        {
            public NotifyCollectionChangedEventHandler? CollectionHandler;
            public EventHandler? ItemsSourceHandler;
            public INotifyCollectionChanged? SubscribedSource;
        }

        private static void AttachAutoScroll(ItemsControl ic)
        {
            // The handler is created once per attach and kept, because removing an event handler
            // needs the same delegate instance.
            var state = new AutoScrollState
            {
                CollectionHandler = (_, args) => OnSourceCollectionChanged(ic, args)
            };
            ic.SetValue(AutoScrollStateProperty, state);
            HookSource(ic, state);

            // ItemsSource change notifications come from the property descriptor, so HookSource
            // runs again whenever a new source is assigned.
            var itemsSourceProperty = DependencyPropertyDescriptor.FromProperty(
                ItemsControl.ItemsSourceProperty, typeof(ItemsControl));
            state.ItemsSourceHandler = (_, _) => HookSource(ic, state);
            itemsSourceProperty.AddValueChanged(ic, state.ItemsSourceHandler);
        }

        private static void DetachAutoScroll(ItemsControl ic)
        {
            // With no stored state there is nothing to remove, so calling this twice, or before
            // any attach, does nothing.
            if (ic.GetValue(AutoScrollStateProperty) is not AutoScrollState state) return;

            if (state.SubscribedSource is not null && state.CollectionHandler is not null)
            {
                state.SubscribedSource.CollectionChanged -= state.CollectionHandler;
            }
            if (state.ItemsSourceHandler is not null)
            {
                DependencyPropertyDescriptor
                    .FromProperty(ItemsControl.ItemsSourceProperty, typeof(ItemsControl))
                    .RemoveValueChanged(ic, state.ItemsSourceHandler);
            }
            ic.ClearValue(AutoScrollStateProperty);
        }

        private static void HookSource(ItemsControl ic, AutoScrollState state)
        {
            // The old collection is released before the new one is checked, so at most one source
            // holds the handler at a time.
            if (state.SubscribedSource is not null && state.CollectionHandler is not null)
            {
                state.SubscribedSource.CollectionChanged -= state.CollectionHandler;
                state.SubscribedSource = null;
            }

            // A source that does not raise CollectionChanged, such as a plain array, leaves
            // SubscribedSource null and auto-scroll idle.
            if (ic.ItemsSource is INotifyCollectionChanged inotify && state.CollectionHandler is not null)
            {
                inotify.CollectionChanged += state.CollectionHandler;
                state.SubscribedSource = inotify;
            }
        }

        private static void OnSourceCollectionChanged(ItemsControl ic, NotifyCollectionChangedEventArgs e)
        {
            // Only additions scroll. When one event adds several items, for example three,
            // NewItems[2] is the one brought into view.
            if (e.Action != NotifyCollectionChangedAction.Add) return;
            if (e.NewItems is null || e.NewItems.Count == 0) return;
            var newItem = e.NewItems[e.NewItems.Count - 1];
            if (newItem is null) return;

            BringItemIntoView(ic, newItem);
        }

        /// <summary>
        /// Scrolls the specified item into view when set to a non-null value.
        /// Set to a new value each time a scroll is desired - raises the property change event.
        /// </summary>
        public static readonly DependencyProperty ScrollIntoViewItemProperty =
            DependencyProperty.RegisterAttached(
                "ScrollIntoViewItem",
                typeof(object),
                typeof(ItemsControlExtra),
                new PropertyMetadata(null, OnScrollIntoViewItemChanged));

        [AttachedPropertyBrowsableForType(typeof(ItemsControl))]
        public static object GetScrollIntoViewItem(ItemsControl element)
        {
            return element.GetValue(ScrollIntoViewItemProperty);
        }

        public static void SetScrollIntoViewItem(ItemsControl element, object value)
        {
            element.SetValue(ScrollIntoViewItemProperty, value);
        }

        private static void OnScrollIntoViewItemChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (d is not ItemsControl ic) return;
            // A null value is ignored, and assigning the value already held raises no change, so
            // repeating the same item does not scroll again.
            if (e.NewValue is null) return;

            BringItemIntoView(ic, e.NewValue);
        }

        /// <summary>
        /// Brings the item's container into view, deferring until realization if needed.
        /// </summary>
        private static void BringItemIntoView(ItemsControl ic, object item)
        {
            // ContextIdle runs after pending layout and render work, so a container for a newly
            // added item has usually been generated by then.
            ic.Dispatcher.BeginInvoke(DispatcherPriority.ContextIdle, new Action(delegate
            {
                if (ic.ItemContainerGenerator.ContainerFromItem(item) is FrameworkElement fe)
                {
                    fe.BringIntoView();
                    return;
                }

                var generator = ic.ItemContainerGenerator;
                // If generation has already finished and there is still no container for the item,
                // nothing is scrolled.
                if (generator.Status == GeneratorStatus.ContainersGenerated) return;

                EventHandler? onStatusChanged = null;
                // This is a one-shot handler: it removes itself on the first ContainersGenerated
                // status and then looks up the container once.
                onStatusChanged = (_, _) =>
                {
                    if (generator.Status != GeneratorStatus.ContainersGenerated) return;
                    generator.StatusChanged -= onStatusChanged;
                    if (generator.ContainerFromItem(item) is FrameworkElement fe)
                    {
                        fe.BringIntoView();
                    }
                };
                generator.StatusChanged += onStatusChanged;
            }));
        }
    }
}
