namespace RENVETRO.Core.Helpers;

/// <summary>
/// Contract for &quot;revert on unselect&quot; state snapshot/restore pairs held by per-detail-panel controls.
/// Implementations capture a snapshot of some piece of control state on demand via
/// <see cref="Store"/>, then restore that state via <see cref="Revert"/> when the
/// host detail panel deselects.
/// </summary>
/// <remarks>
/// The revert API is split so the host drives it explicitly:
/// <list type="bullet">
/// <item><description><see cref="Store"/>: explicit. Host panel's SelectionChanged handler calls this when the selection becomes actionable.</description></item>
/// <item><description><see cref="Revert"/>: explicit. Host panel's SelectionChanged handler calls this when the selection becomes unactionable, BEFORE SelectedItem reassignment on the next selection.</description></item>
/// </list>
/// </remarks>
public interface IRevertAction
{
    /// <summary>True if a snapshot is currently stored and revert is safe to call.</summary>
    bool HasOriginalValue { get; }

    /// <summary>True for the duration of the synchronous portion of <see cref="Revert"/>. Used to guard side effects from firing into a half-restored control.</summary>
    bool IsReverting { get; }

    /// <summary>Captures the current state into a fresh snapshot. Safe to call repeatedly to re-bake.</summary>
    void Store();

    /// <summary>Restores the snapshot.</summary>
    void Revert();
}
