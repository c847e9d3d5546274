/*
 * Builds a MenuItem icon from attached values. The first IconGeometry assignment creates a Path,
 * copies the current IconStyle and IconFill onto it, and installs it as Icon. Later geometry
 * changes only replace its Data. IconStyle and IconFill changes are pushed onto any Shape that is
 * already the icon, so setting them before or after the geometry gives the same result.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Shapes;

namespace RENVETRO.Core.Helpers.AttachedProperties
{
    /// <summary>
    /// Attached properties for setting an icon (a <see cref="Path"/>) on a <see cref="MenuItem"/>.
    /// </summary>
    [StyleTypedProperty(Property = "IconStyle", StyleTargetType = typeof(System.Windows.Shapes.Path))]
    public static class MenuItemExtra
    {
        public static readonly DependencyProperty IconGeometryProperty =
            DependencyProperty.RegisterAttached(
                "IconGeometry",
                typeof(Geometry),
                typeof(MenuItemExtra),
                new PropertyMetadata(null, OnIconGeometryChanged));

        public static void SetIconGeometry(MenuItem obj, Geometry value)
        {
            obj.SetValue(IconGeometryProperty, value);
        }

        public static readonly DependencyProperty IconStyleProperty =
            DependencyProperty.RegisterAttached(
                "IconStyle",
                typeof(Style),
                typeof(MenuItemExtra),
                new PropertyMetadata(null, OnIconStyleChanged));

        public static void SetIconStyle(MenuItem obj, Style value)
        {
            obj.SetValue(IconStyleProperty, value);
        }

        public static readonly DependencyProperty IconFillProperty =
            DependencyProperty.RegisterAttached(
                "IconFill",
                typeof(Brush),
                typeof(MenuItemExtra),
                new PropertyMetadata(Brushes.Black, OnIconFillChanged));

        public static void SetIconFill(DependencyObject obj, Brush value)
        {
            obj.SetValue(IconFillProperty, value);
        }

        private static void OnIconGeometryChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (d is not MenuItem item) return;

            // An existing Path icon is reused, while an icon of any other kind is replaced by a
            // new Path.
            if (item.Icon is not Path path)
            {
                path = new Path();
                // Reading the stored values here is what lets IconStyle or IconFill set earlier
                // take effect on the Path. Without any IconFill set, the Black default comes
                // through.
                path.Style = item.GetValue(IconStyleProperty) as Style;
                path.SetCurrentValue(Shape.FillProperty, item.GetValue(IconFillProperty) as Brush);
                item.Icon = path;
            }
            // A null geometry clears the Path's Data but leaves the Path in place as the icon.
            path.SetCurrentValue(Path.DataProperty, e.NewValue as Geometry);
        }

        private static void OnIconStyleChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (d is not MenuItem item) return;
            // The style only applies here if an icon already exists; a Path created later by
            // IconGeometry picks up IconStyle and IconFill when it is created.
            if (item.Icon is Shape shape)
            {
                // A null new value removes the Style from the existing shape.
                shape.Style = e.NewValue as Style;
            }
        }

        private static void OnIconFillChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (d is not MenuItem item) return;
            if (item.Icon is Shape shape)
            {
                // The default black fill is applied when the Path is created; this callback runs
                // only on change.
                shape.SetCurrentValue(Shape.FillProperty, e.NewValue as Brush);
            }
        }
    }
}
