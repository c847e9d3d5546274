' Holds an ID and an arbitrary value in memory as an ISimpleFact, and tells bound listeners
' through INotifyPropertyChanged when the value is set.
Imports System.ComponentModel


''' <summary>
''' Declared outside the Renvetro.Fact namespace block. Only Value raises PropertyChanged; ID
''' changes and the constructors raise nothing.
''' </summary>
<DefaultProperty("Value")> _
Public Class StaticFact
    Implements Renvetro.Fact.ISimpleFact
    Implements INotifyPropertyChanged

    Private _Id As String
    Private _value As Object


    Public Sub New()
    End Sub


    Public Sub New(ByVal value As Object)
        Me._value = value
    End Sub

    Public Sub New(ByVal Id As String, ByVal value As Object)
        Me._Id = Id
        Me._value = value

    End Sub


    Public Property ID() As String Implements Renvetro.Fact.ISimpleFact.ID
        Get
            Return Me._Id
        End Get
        Set(ByVal value As String)
            Me._Id = value
        End Set
    End Property

    ''' <summary>
    ''' Value is typed Object, so a value of any type, or Nothing, is stored without conversion.
    ''' </summary>
    Public Property Value() As Object Implements Renvetro.Fact.ISimpleFact.Value
        Get
            Return Me._value
        End Get
        Set(ByVal value As Object)
            Me._value = value
            ' Raised on every assignment, even when the new value equals the old one; with no
            ' subscribers RaiseEvent does nothing.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Value"))
        End Set
    End Property

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

End Class
