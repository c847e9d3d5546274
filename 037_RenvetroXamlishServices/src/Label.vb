''' <summary>
''' Subclasses the Windows Forms label without adding any behaviour.
''' </summary>
Public Class Label : Inherits System.Windows.Forms.Label
End Class
