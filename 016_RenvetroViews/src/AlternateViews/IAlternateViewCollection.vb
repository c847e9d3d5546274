' A non-generic list of alternate views for one group, with typed lookup by key or position.
Imports System.Collections

Namespace AlternateViews
Public Interface IAlternateViewCollection
  Inherits IList
#Region "Public Properties"

  Property AlernateViewGroupID() As String

  Overloads Property Item(ByVal key As String) As IAlternateView

  Overloads Property Item(ByVal index As Integer) As IAlternateView
#End Region

End Interface
End Namespace
