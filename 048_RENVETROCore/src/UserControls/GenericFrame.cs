/*
 * A content control whose own content is the body, plus header values: a Title, a geometry Icon,
 * and styles for the header, the icon container and the title container. Each of these is a plain
 * dependency property with no change callback. Dispose removes every binding set on the frame
 * itself.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Markup;
using System.Windows.Media;

namespace RENVETRO.Core.UserControls
{
    /// <summary>
    /// StyleTypedProperty tells designers which element type each style property targets.
    /// ContentProperty makes child elements written in markup fill Content.
    /// </summary>
    [StyleTypedProperty(Property = "TitleContainerStyle", StyleTargetType = typeof(Label))]
    [StyleTypedProperty(Property = "IconContainerStyle", StyleTargetType = typeof(Button))]
    [StyleTypedProperty(Property = "HeaderStyle", StyleTargetType = typeof(FrameworkElement))]
    [ContentProperty("Content")]
    public class GenericFrame : ContentControl, IDisposable
    {
        public static readonly DependencyProperty HeaderStyleProperty = DependencyProperty.Register("HeaderStyle", typeof(Style), typeof(GenericFrame));
        public static readonly DependencyProperty IconProperty = DependencyProperty.Register("Icon", typeof(Geometry), typeof(GenericFrame));
        public static readonly DependencyProperty IconContainerStyleProperty = DependencyProperty.Register("IconContainerStyle", typeof(Style), typeof(GenericFrame));
        /// <summary>
        /// Typed as object, so Title can hold a string or any other content.
        /// </summary>
        public static readonly DependencyProperty TitleProperty = DependencyProperty.Register("Title", typeof(object), typeof(GenericFrame));
        public static readonly DependencyProperty TitleContainerStyleProperty = DependencyProperty.Register("TitleContainerStyle", typeof(Style), typeof(GenericFrame));

        public Style HeaderStyle
        {
            get { return (Style)GetValue(HeaderStyleProperty); }
            set { SetValue(HeaderStyleProperty, value); }
        }

        public Geometry Icon
        {
            get { return (Geometry)GetValue(IconProperty); }
            set { SetValue(IconProperty, value); }
        }

        public Style IconContainerStyle
        {
            get { return (Style)GetValue(IconContainerStyleProperty); }
            set { SetValue(IconContainerStyleProperty, value); }
        }

        public object Title
        {
            get { return GetValue(TitleProperty); }
            set { SetValue(TitleProperty, value); }
        }

        public Style TitleContainerStyle
        {
            get { return (Style)GetValue(TitleContainerStyleProperty); }
            set { SetValue(TitleContainerStyleProperty, value); }
        }

        /// <summary>
        /// ClearAllBindings acts only on this element's own properties, so bindings on child
        /// elements remain. The method is virtual so subclasses can release more, and an override
        /// should call this base method to keep the clearing.
        /// </summary>
        public virtual void Dispose()
        {
            BindingOperations.ClearAllBindings(this);
        }
    }
}
