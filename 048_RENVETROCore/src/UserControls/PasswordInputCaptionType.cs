using System.Windows;
using System.Windows.Controls;
using HandyControl.Tools.Extension;

namespace RENVETRO.Core.UserControls;

/// <summary>
/// Selects which caption colour preset a <see cref="PasswordInput"/> uses by default.
/// <see cref="Error"/> renders the ErrorBrush default for confirm-mismatch and policy-violation messages.
/// An explicitly-bound <see cref="PasswordInput.CaptionForeground"/> still wins.
/// </summary>
public enum PasswordInputCaptionType
{
    /// <summary>
    /// Renders the standard secondary caption colour.
    /// </summary>
    Default,

    /// <summary>
    /// Renders the error caption colour so policy or mismatch issues stand out without an extra host brush.
    /// </summary>
    Error
}
