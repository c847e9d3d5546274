''' <summary>
''' Contract for building the default set of context menu strips.
''' </summary>
Public Interface IContextMenuFactory
    Function GetDefaultContextMenus() As System.Collections.Generic.List(Of System.Windows.Forms.ContextMenuStrip)
End Interface
