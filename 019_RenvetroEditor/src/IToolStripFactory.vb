' Contract for building default tool strips, optionally including a navigation combo box bound to
' a list through its display and value members.
Imports System.ComponentModel
Public Interface IToolStripFactory
    Function GetDefaultToolStrips() As System.Collections.Generic.List(Of System.Windows.Forms.ToolStrip)
    Function GetDefaultToolStrips(ByVal list As System.ComponentModel.IBindingList, ByVal navigationCaption As String, ByVal displayMember As String, ByVal valueMember As String) As System.Collections.Generic.List(Of System.Windows.Forms.ToolStrip)
End Interface
