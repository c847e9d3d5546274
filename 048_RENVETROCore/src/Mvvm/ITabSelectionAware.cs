namespace RENVETRO.Core.Mvvm;

/// <summary>
/// Implemented by tab viewmodels that want a hook on selection transitions —
/// fires on every «this tab is now the visible one» edge, including the
/// initial entry. Distinct from <see cref="ITabbedContent.ActivateAsync"/>;
/// use this hook for toolbar/command initial-state refreshes that need to
/// run on every visit.
/// </summary>
public interface ITabSelectionAware
{
    /// <summary>Invoked when this tab becomes the visible selection.</summary>
    void OnTabSelected();

    /// <summary>Invoked when another tab is about to take selection.</summary>
    void OnTabDeselected();
}
