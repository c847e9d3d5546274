/*
 * Wraps one content element and merges two error sources into one state: an ErrorMessage set by
 * the host and the WPF Validation errors of the wrapped element. When Content changes, the control
 * moves its Validation.Error handler from the old child to the new one, hides the child's own
 * error template and reads the child's current errors. A change to ErrorMessage,
 * HasInnerValidationError or InnerValidationErrorText runs the shared change callback. That
 * callback recomputes the read-only HasValidationError and EffectiveErrorText outputs.
 */
using System.Linq;
using System.Windows;
using System.Windows.Controls;

namespace RENVETRO.Core.UserControls
{
    public class RequiredField : ContentControl
    {
        public static readonly DependencyProperty InlineTextProperty =
            DependencyProperty.Register(nameof(InlineText), typeof(string), typeof(RequiredField),
                new PropertyMetadata("Required field"));

        public static readonly DependencyProperty InfoTooltipTextProperty =
            DependencyProperty.Register(nameof(InfoTooltipText), typeof(string), typeof(RequiredField),
                new PropertyMetadata(null));

        public static readonly DependencyProperty ShowInfoIconProperty =
            DependencyProperty.Register(nameof(ShowInfoIcon), typeof(bool), typeof(RequiredField),
                new PropertyMetadata(true));

        public static readonly DependencyProperty InfoIconOffsetProperty =
            DependencyProperty.Register(nameof(InfoIconOffset), typeof(Thickness), typeof(RequiredField),
                new PropertyMetadata(new Thickness(0, 2, 0, 0)));

        public static readonly DependencyProperty ValidationDisplayModeProperty =
            DependencyProperty.Register(nameof(ValidationDisplayMode), typeof(ValidationDisplayMode), typeof(RequiredField),
                new PropertyMetadata(ValidationDisplayMode.InlineText));

        /// <summary>
        /// Host-supplied error text. Any non-empty string overrides the inner validation text, and
        /// its change callback triggers the aggregate recomputation.
        /// </summary>
        public static readonly DependencyProperty ErrorMessageProperty =
            DependencyProperty.Register(nameof(ErrorMessage), typeof(string), typeof(RequiredField),
                new PropertyMetadata(null, OnAggregatePropertyChanged));

        /// <summary>
        /// Read-only to callers because only this class holds the key, so only OnContentChanged and
        /// RefreshInnerValidationState write it. Like the other inputs, its change callback feeds
        /// RecomputeAggregates.
        /// </summary>
        private static readonly DependencyPropertyKey HasInnerValidationErrorPropertyKey =
            DependencyProperty.RegisterReadOnly(nameof(HasInnerValidationError), typeof(bool), typeof(RequiredField),
                new PropertyMetadata(false, OnAggregatePropertyChanged));
        public static readonly DependencyProperty HasInnerValidationErrorProperty = HasInnerValidationErrorPropertyKey.DependencyProperty;

        private static readonly DependencyPropertyKey InnerValidationErrorTextPropertyKey =
            DependencyProperty.RegisterReadOnly(nameof(InnerValidationErrorText), typeof(string), typeof(RequiredField),
                new PropertyMetadata(null, OnAggregatePropertyChanged));
        public static readonly DependencyProperty InnerValidationErrorTextProperty = InnerValidationErrorTextPropertyKey.DependencyProperty;

        /// <summary>
        /// Written only by RecomputeAggregates and has no change callback, since it is an output of
        /// the aggregation rather than an input.
        /// </summary>
        private static readonly DependencyPropertyKey HasValidationErrorPropertyKey =
            DependencyProperty.RegisterReadOnly(nameof(HasValidationError), typeof(bool), typeof(RequiredField),
                new PropertyMetadata(false));
        public static readonly DependencyProperty HasValidationErrorProperty = HasValidationErrorPropertyKey.DependencyProperty;

        private static readonly DependencyPropertyKey EffectiveErrorTextPropertyKey =
            DependencyProperty.RegisterReadOnly(nameof(EffectiveErrorText), typeof(string), typeof(RequiredField),
                new PropertyMetadata(null));
        public static readonly DependencyProperty EffectiveErrorTextProperty = EffectiveErrorTextPropertyKey.DependencyProperty;

        public string InlineText
        {
            get => (string)GetValue(InlineTextProperty);
            set => SetValue(InlineTextProperty, value);
        }

        public string InfoTooltipText
        {
            get => (string)GetValue(InfoTooltipTextProperty);
            set => SetValue(InfoTooltipTextProperty, value);
        }

        public bool ShowInfoIcon
        {
            get => (bool)GetValue(ShowInfoIconProperty);
            set => SetValue(ShowInfoIconProperty, value);
        }

        public Thickness InfoIconOffset
        {
            get => (Thickness)GetValue(InfoIconOffsetProperty);
            set => SetValue(InfoIconOffsetProperty, value);
        }

        public ValidationDisplayMode ValidationDisplayMode
        {
            get => (ValidationDisplayMode)GetValue(ValidationDisplayModeProperty);
            set => SetValue(ValidationDisplayModeProperty, value);
        }

        public string ErrorMessage
        {
            get => (string)GetValue(ErrorMessageProperty);
            set => SetValue(ErrorMessageProperty, value);
        }

        public bool HasInnerValidationError
        {
            get => (bool)GetValue(HasInnerValidationErrorProperty);
            private set => SetValue(HasInnerValidationErrorPropertyKey, value);
        }

        public string InnerValidationErrorText
        {
            get => (string)GetValue(InnerValidationErrorTextProperty);
            private set => SetValue(InnerValidationErrorTextPropertyKey, value);
        }

        public bool HasValidationError
        {
            get => (bool)GetValue(HasValidationErrorProperty);
            private set => SetValue(HasValidationErrorPropertyKey, value);
        }

        public string EffectiveErrorText
        {
            get => (string)GetValue(EffectiveErrorTextProperty);
            private set => SetValue(EffectiveErrorTextPropertyKey, value);
        }

        protected override void OnContentChanged(object oldContent, object newContent)
        {
            base.OnContentChanged(oldContent, newContent);

            // The handler comes off the old content before the new content is wired, so an element
            // removed from this control no longer updates its error state.
            if (oldContent is DependencyObject oldChild)
                Validation.RemoveErrorHandler(oldChild, OnInnerValidationError);

            if (newContent is UIElement newChild)
            {
                // Clearing the error template suppresses WPF's default error adorner on the child,
                // leaving error display to this control's own properties.
                Validation.SetErrorTemplate(newChild, null);
                Validation.AddErrorHandler(newChild, OnInnerValidationError);
                // Reads errors that already exist, because the Error event only reports changes
                // raised after the handler is attached.
                RefreshInnerValidationState(newChild);
            }
            else
            {
                // Null or non-UIElement content gets no handler, so the inner state is reset to no
                // error. Both setters reach RecomputeAggregates through their change callbacks.
                HasInnerValidationError = false;
                InnerValidationErrorText = null;
            }
        }

        /// <summary>
        /// WPF raises Validation.Error only for bindings that set NotifyOnValidationError. The
        /// handler ignores which error was added or removed and rereads the whole state of the
        /// current Content.
        /// </summary>
        private void OnInnerValidationError(object sender, ValidationErrorEventArgs e)
        {
            if (Content is DependencyObject element)
                RefreshInnerValidationState(element);
        }

        private void RefreshInnerValidationState(DependencyObject element)
        {
            // Only the first error is shown. With no errors, FirstOrDefault returns null and the
            // text becomes null, and a non-string ErrorContent is turned into text through
            // ToString.
            var errors = Validation.GetErrors(element);
            HasInnerValidationError = Validation.GetHasError(element);
            InnerValidationErrorText = errors.FirstOrDefault()?.ErrorContent?.ToString();
        }

        /// <summary>
        /// One static callback is shared by all three input properties, so any of them changing
        /// recomputes both outputs together.
        /// </summary>
        private static void OnAggregatePropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (d is RequiredField field)
                field.RecomputeAggregates();
        }

        private void RecomputeAggregates()
        {
            // ErrorMessage wins: it represents a host-driven, explicit message. The
            // inner Validation summary is fallback for cases where the host hasn't
            // driven a separate string.
            var hasHostError = !string.IsNullOrEmpty(ErrorMessage);
            // Example: ErrorMessage "Enter a date" with inner error "Invalid format" gives true
            // and "Enter a date". An empty ErrorMessage with the same inner error gives true and
            // "Invalid format", and with neither present the result is false and null.
            HasValidationError = hasHostError || HasInnerValidationError;
            EffectiveErrorText = hasHostError ? ErrorMessage : InnerValidationErrorText;
        }
    }
}
