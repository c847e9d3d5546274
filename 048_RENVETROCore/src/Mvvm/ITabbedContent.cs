using System.Threading.Tasks;

namespace RENVETRO.Core.Mvvm;

/// <summary>
/// Optional interface for viewmodels whose pages are presented as
/// sub-tabs inside <c>RenvetroTabbedContentControl</c> rather than as
/// full-region content swaps. Implementing this tells the host
/// template that this viewmodel is a tab participant — the host
/// will use <see cref="TabHeader"/> and <see cref="TabOrder"/> to
/// build the tab row.
/// </summary>
public interface ITabbedContent
{
    /// <summary>
    /// Displayed in the tab header strip.
    /// </summary>
    string TabHeader { get; }

    /// <summary>
    /// Zero-based order within the owning <c>TabsViewModel</c>.
    /// </summary>
    int TabOrder { get; }

    /// <summary>
    /// Called when the host transitions from a different tab to this one
    /// (or on first activation). Load data appropriate for
    /// <paramref name="viewMode"/> here — list, detail, add, etc.
    /// </summary>
    /// <param name="deviceId">Current device selection; <c>0</c> when no device is selected.</param>
    /// <param name="viewMode">Whatever view mode the parent TabsViewModel was in when the tab activated.</param>
    Task ActivateAsync(int deviceId, string viewMode);

    /// <summary>
    /// Called when the host transitions away from this tab. Cancel in-flight
    /// work, unsubscribe, release transient UI state. Bound data should be
    /// preserved so the next <see cref="ActivateAsync"/> can short-circuit
    /// when flicking back.
    /// </summary>
    void Deactivate();
}
