/*
 * Attached property that swallows an element's RequestBringIntoView events. The effect is that
 * focusing or selecting the element, or anything inside it, does not make an enclosing
 * ScrollViewer scroll. The change callback unsubscribes first and subscribes again only for true,
 * so at most one handler is ever attached.
 */
namespace RENVETRO.Core.Helpers.AttachedProperties
{
    using System.Windows;
    using System.Windows.Controls.Primitives;

    public static class FrameworkElementExtra
    {
        /// <summary>
        /// Defaults to false, so no handler exists until an element sets it to true.
        /// </summary>
        public static readonly DependencyProperty SuppressBringIntoViewProperty =
            DependencyProperty.RegisterAttached(
                "SuppressBringIntoView",
                typeof(bool),
                typeof(FrameworkElementExtra),
                new PropertyMetadata(false, OnSuppressBringIntoViewChanged));

        [AttachedPropertyBrowsableForType(typeof(FrameworkElement))]
        public static bool GetSuppressBringIntoView(FrameworkElement element)
        {
            return (bool)element.GetValue(SuppressBringIntoViewProperty);
        }

        public static void SetSuppressBringIntoView(FrameworkElement element, bool value)
        {
            element.SetValue(SuppressBringIntoViewProperty, value);
        }

        private static void OnSuppressBringIntoViewChanged(
            DependencyObject d,
            DependencyPropertyChangedEventArgs e)
        {
            // We only support FrameworkElement because RequestBringIntoView is defined there
            if (d is not FrameworkElement element)
            {
                return;
            }

            // Always detach first to avoid duplicate handlers
            element.RequestBringIntoView -= OnRequestBringIntoView;

            // When false is set, the handler stays removed by the line above.
            if (e.NewValue is bool value && value)
            {
                element.RequestBringIntoView += OnRequestBringIntoView;
            }
        }

        /// <summary>
        /// This is one static handler, so the delegate passed to -= matches the one added. Because
        /// the event bubbles, requests raised by descendants are stopped here as well.
        /// </summary>
        private static void OnRequestBringIntoView(
            object sender,
            RequestBringIntoViewEventArgs e)
        {
            // Mark the request as handled so ScrollViewer never performs scrolling
            e.Handled = true;
        }
    }
}
