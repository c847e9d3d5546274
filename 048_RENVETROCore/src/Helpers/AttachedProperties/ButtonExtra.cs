/*
 * Attached properties that paint a vector geometry as a button's background. Setting either
 * Geometry or Fill reruns one callback, which rebuilds a DrawingBrush from the current pair of
 * values and writes it to Background with SetCurrentValue. When no Fill is set, the drawing's
 * brush is bound to the button's Foreground, so the shape takes the text colour. Clearing Geometry
 * clears the Background value instead.
 */
namespace RENVETRO.Core.Helpers.AttachedProperties
{
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Data;
    using System.Windows.Media;

    public static class ButtonExtra
    {
        /// <summary>
        /// Both properties share one change callback, so the brush is rebuilt from the current pair
        /// whichever one changed.
        /// </summary>
        public static readonly DependencyProperty GeometryProperty = DependencyProperty.RegisterAttached("Geometry", typeof(Geometry), typeof(ButtonExtra), new PropertyMetadata(null, OnBackgroundGeometryChanged));
        public static readonly DependencyProperty FillProperty = DependencyProperty.RegisterAttached("Fill", typeof(Brush), typeof(ButtonExtra), new PropertyMetadata(null, OnBackgroundGeometryChanged));

        [AttachedPropertyBrowsableForType(typeof(Button))]
        public static Geometry GetGeometry(Button obj)
        {
            return (Geometry)obj.GetValue(GeometryProperty);
        }

        public static void SetGeometry(Button obj, Geometry value)
        {
            obj.SetValue(GeometryProperty, value);
        }

        [AttachedPropertyBrowsableForType(typeof(Button))]
        public static Brush GetFill(Button obj)
        {
            return (Brush)obj.GetValue(FillProperty);
        }

        public static void SetFill(Button obj, Brush value)
        {
            obj.SetValue(FillProperty, value);
        }

        private static void OnBackgroundGeometryChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (d is not Button button)
            {
                return;
            }

            // The attached value is read instead of e.NewValue because this callback serves both
            // properties.
            var geometry = GetGeometry(button);
            if (geometry == null)
            {
                // With no geometry there is nothing to draw, so Background falls back to whatever
                // other sources supply.
                button.ClearValue(Control.BackgroundProperty);
                return;
            }

            var geometryDrawing = new GeometryDrawing { Geometry = geometry };
            var brush = GetFill(button);
            if (brush == null)
            {
                // The binding keeps the shape's colour in step with later Foreground changes
                // without running this callback again.
                var binding = new Binding("Foreground") { Source = button };
                BindingOperations.SetBinding(geometryDrawing, GeometryDrawing.BrushProperty, binding);
            }
            else
            {
                geometryDrawing.Brush = brush;
            }

            // Uniform scales the geometry to fit the button while keeping its aspect ratio.
            var drawingBrush = new DrawingBrush
            {
                Stretch = Stretch.Uniform,
                Drawing = geometryDrawing
            };

            // SetCurrentValue changes the effective value without replacing a binding set on
            // Background.
            button.SetCurrentValue(Control.BackgroundProperty, drawingBrush);
        }
    }
}
