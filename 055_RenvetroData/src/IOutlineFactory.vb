''' <summary>
''' Disposable factory for outline node collections, with full and optimized refresh (optionally for
''' one node), an OutlineFactoryEvent paired with an OnOutlineFactoryEvent method, and switches for
''' qualifiers, their cache and outline numbering.
''' </summary>
<CLSCompliant(True)> _
Public Interface IOutlineFactory
    Inherits IDisposable

    Delegate Sub OutlineFactoryEventHandler(ByVal sender As Object, ByVal e As OutlineFactoryEventArgs)

    Event OutlineFactoryEvent As OutlineFactoryEventHandler

    Function CreateNodeCollection() As IOutlineNodeCollection
    Sub Refresh()
    Sub RefreshOptimized()
    Sub RefreshOptimized(ByVal node As IOutlineNode)
    Sub OnOutlineFactoryEvent(ByVal sender As Object, ByVal e As OutlineFactoryEventArgs)
    Property UseQualifiers() As Boolean
    Property UseQualifiersCache() As Boolean
    Property UseOutlineNumbering() As Boolean
    Property ID() As String

End Interface
