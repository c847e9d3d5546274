' Wraps another fact and exposes its boolean value inverted in both directions, while ID passes
' straight through. When the wrapped fact raises a change notification for Value, it is re-raised
' from the wrapper, so listeners on the negated fact stay in step.
Imports System.ComponentModel
Imports Renvetro.Fact
<System.ComponentModel.DefaultProperty("Fact")> _
Public Class NotFact
    Implements ISimpleFact
    Implements System.ComponentModel.INotifyPropertyChanged
    Private _Fact As Renvetro.Fact.ISimpleFact
    Public Property Fact() As ISimpleFact
        Get
            Return _Fact
        End Get
        Set(ByVal value As Renvetro.Fact.ISimpleFact)
            _Fact = value
            ' Only facts that notify changes get a listener; other facts still work, but the
            ' wrapper then raises Value only when written through itself.
            If TypeOf _Fact Is INotifyPropertyChanged Then
                AddHandler (CType(_Fact, INotifyPropertyChanged)).PropertyChanged, AddressOf Fact_PropertyChanged
            End If

        End Set
    End Property
    Public Sub New()
    End Sub
    Public Sub New(ByVal Fact As ISimpleFact)
        Me.Fact = Fact
    End Sub

#Region "ISimpleFact Members"

    Public Property ID() As String Implements Renvetro.Fact.ISimpleFact.ID
        Get
            Return _Fact.ID
        End Get
        Set(ByVal value As String)
            _Fact.ID = value
        End Set
    End Property

    Public Property Value() As Object Implements Renvetro.Fact.ISimpleFact.Value
        Get
            ' Example: a wrapped Value of True reads here as False, and a Nothing wrapped value
            ' converts to False and so reads as True.
            Return Not CBool(_Fact.Value)
        End Get
        Set(ByVal value As Object)
            Dim f As System.ComponentModel.IEditableObject
            ' Editable facts receive the write between BeginEdit and EndEdit so they treat it as
            ' one edit; writing True here stores False in the wrapped fact.
            If TypeOf _Fact Is System.ComponentModel.IEditableObject Then
                f = CType(_Fact, System.ComponentModel.IEditableObject)
                f.BeginEdit()
                _Fact.Value = Not CBool(value)
                f.EndEdit()
                f = Nothing
            Else
                _Fact.Value = Not CBool(value)
            End If
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Value"))
        End Set
    End Property

#End Region

#Region "INotifyPropertyChanged Members"

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Private Sub Fact_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        If e.PropertyName = "Value" Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Value"))
        End If
    End Sub
#End Region
End Class
