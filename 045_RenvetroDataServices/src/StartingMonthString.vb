' Presents a numeric month held by another fact as the month's full name, so 3 becomes the current
' culture's name for March. It re-raises the inner fact's Value changes so that bindings refresh
' the name.
Imports Renvetro.Fact
Imports System.ComponentModel

<DefaultProperty("Fact")> _
Public Class StartingMonthString
    Implements ISimpleFact
    Implements INotifyPropertyChanged

    Private _fact As ISimpleFact
    Public Property Fact() As ISimpleFact
        Get
            Return _fact
        End Get
        Set(ByVal value As ISimpleFact)
            ' The handler is removed from the previous fact before the new one is hooked, so a
            ' replaced fact no longer raises changes through this object.
            If _fact IsNot Nothing AndAlso TypeOf _fact Is INotifyPropertyChanged Then
                RemoveHandler CType(_fact, INotifyPropertyChanged).PropertyChanged, AddressOf Fact_PropertyChanged
            End If
            _fact = value
            If TypeOf _fact Is INotifyPropertyChanged Then
                AddHandler CType(_fact, INotifyPropertyChanged).PropertyChanged, AddressOf Fact_PropertyChanged
            End If
        End Set
    End Property

    Private Sub Fact_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        If e.PropertyName = "Value" Then
            ' Only Value changes are forwarded, and the sender passed on is the inner fact rather
            ' than this object.
            RaiseEvent PropertyChanged(sender, New PropertyChangedEventArgs("Value"))
        End If
    End Sub

    Private _id As String
    Public Property ID() As String Implements Renvetro.Fact.ISimpleFact.ID
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public Property Value() As Object Implements Renvetro.Fact.ISimpleFact.Value
        Get
            ' Year 1 and day 1 are fixed only to build a date. A month outside 1 to 12 makes the
            ' DateTime constructor throw.
            Dim dt As New DateTime(1, CInt(Fact.Value), 1)
            Return Format(dt, "MMMM")
        End Get
        Set(ByVal value As Object)
            Throw New ApplicationException("StartingMonthString value is readonly")
        End Set
    End Property

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
End Class
