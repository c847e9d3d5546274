Imports System.ComponentModel
Imports Renvetro.Fact

''' <summary>
''' A fact whose value is a named property of another object, read when asked for. When that
''' object reports the property changed, so does this fact's Value.
''' </summary>
Public Class DynamicFact
    Implements ISimpleFact
    Implements INotifyPropertyChanged

    Private ReadOnly Source As Object
    Private ReadOnly PropertyName As String

    Public Sub New(ByVal Source As Object, ByVal PropertyName As String)
        Me.Source = Source
        Me.PropertyName = PropertyName
        If TypeOf Source Is INotifyPropertyChanged Then
            AddHandler CType(Source, INotifyPropertyChanged).PropertyChanged, AddressOf Source_PropertyChanged
        End If
    End Sub

    Public Property ID() As String Implements ISimpleFact.ID

    Public Property Value() As Object Implements ISimpleFact.Value
        Get
            Return Source.GetType().GetProperty(PropertyName).GetValue(Source, Nothing)
        End Get
        Set(ByVal value As Object)
            Source.GetType().GetProperty(PropertyName).SetValue(Source, value, Nothing)
        End Set
    End Property

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Private Sub Source_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        If e.PropertyName = PropertyName Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Value"))
        End If
    End Sub

End Class
