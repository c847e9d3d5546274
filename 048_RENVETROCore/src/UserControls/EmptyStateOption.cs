namespace RENVETRO.Core.UserControls;

/// <summary>
/// Identifies one of the standardized recovery actions surfaced on an empty state.
/// </summary>
public enum EmptyStateOption
{
    /// <summary>
    /// Icon + title + description only — no recovery affordances.
    /// </summary>
    Simple,

    /// <summary>
    /// Adds a Refresh action to recover from a failed/empty load.
    /// </summary>
    Basic
}
