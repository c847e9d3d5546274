' Runs an event handler when a watched fact's Value changes, either on any change or only when it
' changes to a chosen value.
Imports System
Imports System.ComponentModel
Imports Renvetro.Events
Imports Renvetro.Fact

Public Class OnFactChanged
    Implements IDisposable
    ''' <summary>
    ''' WithEvents rewires Fact_PropertyChanged whenever this field is reassigned, so setting Fact,
    ''' or clearing it in Dispose, attaches or detaches the listener.
    ''' </summary>
    Private WithEvents _Fact As INotifyPropertyChanged
    Public Property Fact() As ISimpleFact
        Get
            Return _Fact
        End Get
        Set(ByVal value As ISimpleFact)
            _Fact = value
        End Set
    End Property
    Public Value As Object = Nothing
    Public Action As renvetro.Events.IEventHandler(Of EventArgs)

#Region "Fact management"

    Private Sub Fact_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _Fact.PropertyChanged
        If e.PropertyName = "Value" Then
            ' A Nothing Value means any change fires Action; otherwise only a match does, e.g.
            ' Value True fires when the fact becomes True but not when it becomes False.
            If Value Is Nothing OrElse Object.Equals(Me.Fact.Value, Value) Then
                Me.Action.HandleEvent(sender, EventArgs.Empty)
            End If
        End If
    End Sub
#End Region
#Region "IDisposable Members"

    Private disposedValue As Boolean = False        ' To detect redundant calls
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me._Fact = Nothing
                Me.Value = Nothing
                Me.Action = Nothing
            End If

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region
End Class
