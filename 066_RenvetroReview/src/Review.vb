Imports System.ComponentModel
Imports Renvetro.Fact

''' <summary>
''' One check of the plan, shown by ReviewView: it passes while its Condition fact holds and is
''' offered while its EnabledCondition fact holds (always, when it has none). Changes of either
''' fact are reported as changes of Success and Enabled.
''' </summary>
Public Class Review
    Implements INotifyPropertyChanged

    Public Property Description As String
    Public Property SuccessText As String
    Public Property FailureText As String

    ''' <summary>
    ''' Run by the help link that ReviewView shows when the review fails.
    ''' </summary>
    Public Property Help As Renvetro.Events.IEventHandler(Of EventArgs)

    Private _Condition As ISimpleFact
    Private _EnabledCondition As ISimpleFact

    Public Property Condition() As ISimpleFact
        Get
            Return _Condition
        End Get
        Set(ByVal value As ISimpleFact)
            Follow(_Condition, value, AddressOf Condition_PropertyChanged)
            _Condition = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Success"))
        End Set
    End Property

    Public Property EnabledCondition() As ISimpleFact
        Get
            Return _EnabledCondition
        End Get
        Set(ByVal value As ISimpleFact)
            Follow(_EnabledCondition, value, AddressOf EnabledCondition_PropertyChanged)
            _EnabledCondition = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Enabled"))
        End Set
    End Property

    Public ReadOnly Property Success() As Boolean
        Get
            Return _Condition IsNot Nothing AndAlso IsTrue(_Condition.Value)
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean
        Get
            Return _EnabledCondition Is Nothing OrElse IsTrue(_EnabledCondition.Value)
        End Get
    End Property

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' A fact with no value, or one that is not a truth value, does not hold.
    ''' </summary>
    Private Shared Function IsTrue(ByVal Value As Object) As Boolean
        Dim Result As Boolean
        Return Value IsNot Nothing AndAlso Boolean.TryParse(Value.ToString(), Result) AndAlso Result
    End Function

    Private Shared Sub Follow(ByVal OldFact As ISimpleFact, ByVal NewFact As ISimpleFact, ByVal Handler As PropertyChangedEventHandler)
        If TypeOf OldFact Is INotifyPropertyChanged Then RemoveHandler CType(OldFact, INotifyPropertyChanged).PropertyChanged, Handler
        If TypeOf NewFact Is INotifyPropertyChanged Then AddHandler CType(NewFact, INotifyPropertyChanged).PropertyChanged, Handler
    End Sub

    Private Sub Condition_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Success"))
    End Sub

    Private Sub EnabledCondition_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Enabled"))
    End Sub

End Class
