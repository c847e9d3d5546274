/*
 * A user control that shows a button with optional left and right geometry icons and arbitrary
 * content. The root visual built by InitializeComponent stays as Content. Any content assigned to
 * Content later is moved into ButtonContent and Content is put back, so the inner layout is never
 * replaced. When a template supplies a Button named PART_Button, its Click is marked handled and
 * raised again as this control's own bubbling Click event.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Markup;
using System.Windows.Media;
using System.Windows.Shapes;

namespace RENVETRO.Core.UserControls
{
    /// <summary>
    /// IconsButtonUserControl.xaml 的交互逻辑
    /// </summary>
    [TemplatePart(Name = ButtonTemplatePart, Type = typeof(Button))]
    [StyleTypedProperty(Property = "Style", StyleTargetType = typeof(IconsButtonUserControl))]
    [StyleTypedProperty(Property = "LeftIconStyle", StyleTargetType = typeof(Path))]
    [StyleTypedProperty(Property = "RightIconStyle", StyleTargetType = typeof(Path))]
    [ContentProperty("ButtonContent")]
    public sealed partial class IconsButtonUserControl : UserControl
    {
        /// <summary>
        /// The name a ControlTemplate must give its Button for OnApplyTemplate to hook its Click.
        /// </summary>
        public const string ButtonTemplatePart = "PART_Button";
        public static readonly RoutedEvent ClickEvent = EventManager.RegisterRoutedEvent("Click",
            RoutingStrategy.Bubble, typeof(RoutedEventHandler), typeof(IconsButtonUserControl));

        public static readonly DependencyProperty CommandProperty = DependencyProperty.Register("Command", typeof(ICommand),
            typeof(IconsButtonUserControl));

        public static readonly DependencyProperty CommandParameterProperty = DependencyProperty.Register("CommandParameter", typeof(object),
            typeof(IconsButtonUserControl));

        public static readonly DependencyProperty ButtonContentProperty = DependencyProperty.Register("ButtonContent", typeof(object),
            typeof(IconsButtonUserControl));

        public static readonly DependencyProperty LeftIconProperty = DependencyProperty.Register("LeftIcon", typeof(Geometry),
            typeof(IconsButtonUserControl));

        public static readonly DependencyProperty LeftIconStyleProperty = DependencyProperty.Register("LeftIconStyle", typeof(Style),
            typeof(IconsButtonUserControl));

        public static readonly DependencyProperty RightIconProperty = DependencyProperty.Register("RightIcon", typeof(Geometry),
            typeof(IconsButtonUserControl));

        public static readonly DependencyProperty RightIconStyleProperty = DependencyProperty.Register("RightIconStyle", typeof(Style),
            typeof(IconsButtonUserControl));

        // 原始 Content（XAML 中定义的根视图）
        private readonly FrameworkElement _innerVisual;

        // 防重入标记：确保在程序赋值时不会无限递归
        private bool _isRedirectingContent;

        public IconsButtonUserControl()
        {
            InitializeComponent();
            // Read after InitializeComponent, so it captures the root built there. While
            // InitializeComponent runs, this field is still null and OnContentChanged returns
            // early, so that first assignment stands. If the root is not a FrameworkElement, the
            // field stays null and no content is ever redirected.
            _innerVisual = Content as FrameworkElement;
        }

        /// <summary>
        /// Handlers are added through AddHandler on ClickEvent, so ancestors can also listen for
        /// this same bubbling event.
        /// </summary>
        public event RoutedEventHandler Click
        {
            add { AddHandler(ClickEvent, value); }
            remove { RemoveHandler(ClickEvent, value); }
        }

        public ICommand Command
        {
            get { return (ICommand)GetValue(CommandProperty); }
            set { SetValue(CommandProperty, value); }
        }

        public object CommandParameter
        {
            get { return GetValue(CommandParameterProperty); }
            set { SetValue(CommandParameterProperty, value); }
        }

        /// <summary>
        /// 表示 IconsButtonUserControl 上显示的内容
        /// </summary>
        public object ButtonContent
        {
            get { return GetValue(ButtonContentProperty); }
            set { SetValue(ButtonContentProperty, value); }
        }

        /// <summary>
        /// 表示按键组件上左侧的图示
        /// </summary>
        public Geometry LeftIcon
        {
            get { return (Geometry)GetValue(LeftIconProperty); }
            set { SetValue(LeftIconProperty, value); }
        }

        /// <summary>
        /// 表示按键组件上左侧图示的 Style
        /// </summary>
        public Style LeftIconStyle
        {
            get { return (Style)GetValue(LeftIconStyleProperty); }
            set { SetValue(LeftIconStyleProperty, value); }
        }

        /// <summary>
        /// 表示按键组件上右侧的图示
        /// </summary>
        public Geometry RightIcon
        {
            get { return (Geometry)GetValue(RightIconProperty); }
            set { SetValue(RightIconProperty, value); }
        }

        /// <summary>
        /// 表示按键组件上右侧的 Style
        /// </summary>
        public Style RightIconStyle
        {
            get { return (Style)GetValue(RightIconStyleProperty); }
            set { SetValue(RightIconStyleProperty, value); }
        }

        /// <summary>
        /// 挂接模板中按键的 Click 事件。
        /// </summary>
        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();

            // GetTemplateChild searches this control's Template, not the XAML root kept in
            // _innerVisual. If no Button has that name, no Click is hooked.
            if (GetTemplateChild(ButtonTemplatePart) is Button innerButton)
            {
                // Removing the handler before adding it keeps a single subscription when the
                // template is applied again and returns the same Button.
                innerButton.Click -= ButtonPart_Click;
                innerButton.Click += ButtonPart_Click;
            }
        }

        // 分支处理 Content
        protected override void OnContentChanged(object oldContent, object newContent)
        {
            // Example: setting Content to "OK" stores "OK" in ButtonContent and then assigns the
            // root back. That nested change re-enters this method and stops at the flag check.
            // Null is redirected the same way and clears ButtonContent.
            base.OnContentChanged(oldContent, newContent);

            if (_innerVisual == null) return;    // 无包裹内容就不做处理
            if (_isRedirectingContent == true) return;   // 防重入
            if (newContent == _innerVisual) return;    // 是通过基类置回时就不处理

            _isRedirectingContent = true;
            try
            {
                ButtonContent = newContent;   // 先把使用者放入的内容转送到 ButtonContent
                Content = _innerVisual;       // 再把 Content 置回原来的根元素
            }
            finally
            {
                _isRedirectingContent = false;
            }
        }

        /// <summary>
        /// 响应单击事件，并重定向为冒泡的 Click 事件
        /// </summary>
        private void ButtonPart_Click(object sender, RoutedEventArgs e)
        {
            // Marking the inner Click handled stops ordinary ancestor handlers from running for
            // the Button's own click. They receive the Click raised here instead, whose source is
            // this control.
            e.Handled = true;
            RaiseEvent(new RoutedEventArgs(ClickEvent, this));
        }
    }
}
