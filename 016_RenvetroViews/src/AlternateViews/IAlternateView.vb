Namespace AlternateViews
''' <summary>
''' A view that can be swapped for others with the same AlernateViewGroupID. ID is the key used to
''' request it.
''' </summary>
Public Interface IAlternateView
#Region "Public Properties"

  'This is the key to which the view can be requested.
  Property ID() As String

  'The views that have the same name are placed in a group.
  'Views in that group can alternate.
  Property AlernateViewGroupID() As String

  'The text displayed in the view selection control
  Property Text() As String

  'the collection of views that alternate with this view
  'note that this could be different at different levels
  Property AlternateViews() As IAlternateViewCollection

#End Region

End Interface
End Namespace
