''' <summary>
''' A fact that can be refreshed from its store. FactGroupCollection calls AddHandlerForRefresh as
''' a fact enters its cache and RemoveHandlerForRefresh when that cache is dropped.
''' </summary>
<CLSCompliant(True)> _
Public Interface IRefresh

    Event OnRefresh As Renvetro.Fact.OnRefreshHandler
    Event AfterRefresh As Renvetro.Fact.AfterRefreshHandler

    Sub AddHandlerForRefresh()

    Sub RemoveHandlerForRefresh()

End Interface
