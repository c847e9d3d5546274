Imports System.ComponentModel
Imports Renvetro.Expert
Imports Renvetro.Fact

''' <summary>
''' Watches whether an item's qualifiers still hold in the plan's expert model. Value is re-evaluated
''' whenever a fact changes, and PropertyChanged("Value") is raised only when the result differs.
''' An item without qualifiers always qualifies.
''' </summary>
Public Class QualifiedObserver
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private ReadOnly Qualifiers As ConditionCollection
    Private ReadOnly Model As ExpertModel
    Private _Value As Boolean

    Public Sub New(ByVal Item As IQualifiers, ByVal Model As ExpertModel)
        Me.Qualifiers = Item.Qualifiers
        Me.Model = Model
        _Value = Evaluate()
        For Each Facts As IFactCollection In Model.FactGroups
            AddHandler Facts.FactChanged, AddressOf FactChanged
        Next
    End Sub

    Public ReadOnly Property Value As Boolean
        Get
            Return _Value
        End Get
    End Property

    Private Function Evaluate() As Boolean
        If Qualifiers Is Nothing OrElse Qualifiers.Count = 0 Then Return True
        Return Qualifiers.Evaluate(Model.ActionServiceHandler)
    End Function

    Private Sub FactChanged(ByVal sender As Object, ByVal e As FactChangedEventArgs)
        Dim NewValue As Boolean = Evaluate()
        If NewValue <> _Value Then
            _Value = NewValue
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Value"))
        End If
    End Sub

    ''' <summary>
    ''' Stops watching the model's facts.
    ''' </summary>
    Public Sub Detach()
        For Each Facts As IFactCollection In Model.FactGroups
            RemoveHandler Facts.FactChanged, AddressOf FactChanged
        Next
    End Sub

End Class
