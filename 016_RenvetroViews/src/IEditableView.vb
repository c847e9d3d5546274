Imports System

''' <summary>
''' A view whose pending edits can be saved on request.
''' </summary>
<CLSCompliant(True)> _
Public Interface IEditableView
  Inherits IView

#Region "Events and Methods"

  'The calling code can explicitly call this to save changes
  'It is wise to implement the
  'view's NavigationHandler method to call this method when navigation away
  'from the view is detected
  Sub Save()
#End Region

End Interface
