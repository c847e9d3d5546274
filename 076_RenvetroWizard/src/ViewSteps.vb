''' <summary>
''' ViewStep pairs a title with a control whose Name serves as the step key, and ViewSteps looks
''' steps up by that key.
''' </summary>
Public Class ViewStep
    Public Title As String
    Public Control As Control
    Public Sub New()
    End Sub
    Public Sub New(ByVal Key As String, ByVal Title As String, ByVal Control As Control)
        Me.Title = Title
        Me.Control = Control
        Me.Key = Key
    End Sub
    ''' <summary>
    ''' Key reads and writes Control.Name, so Control must be assigned before Key is used.
    ''' </summary>
    Public Property Key As String
        Get
            Return Control.Name
        End Get
        Set(ByVal Value As String)
            Control.Name = Value
        End Set
    End Property
End Class

Public Class ViewSteps
    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, ViewStep)
    Protected Overrides Function GetKeyForItem(ByVal item As ViewStep) As String
        Return item.Key
    End Function
End Class
