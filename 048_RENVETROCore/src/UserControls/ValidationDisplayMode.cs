namespace RENVETRO.Core.UserControls;

/// <summary>
/// How a <see cref="PasswordInput"/> surfaces validation/caption text.
/// </summary>
public enum ValidationDisplayMode
{
    /// <summary>
    /// Validation/caption text appears inline below the input field.
    /// </summary>
    InlineText,

    /// <summary>
    /// Validation/caption text is surfaced through an info icon.
    /// </summary>
    InfoIcon
}
