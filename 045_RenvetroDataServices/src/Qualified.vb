' Exposes, as a boolean fact, the result of evaluating a fact's qualifier conditions against an
' ExpertModel. Assigning Fact takes the conditions and the IDs of the facts they read, then
' listens to FactChanged on each group holding those facts. The result is computed on first read
' and cached; a change to a tracked fact re-evaluates it and raises PropertyChanged only when the
' result flips. ExpertModel must be set before Fact, and reassigning it moves the listeners to the
' new model's groups.
Imports Renvetro.Expert
Imports Renvetro.Fact
<System.ComponentModel.DefaultProperty("Fact")> _
Public Class Qualified
    Implements ISimpleFact, System.ComponentModel.INotifyPropertyChanged, IInvocationID


    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Dim ConditionCollection As ConditionCollection
    Private _ExpertModel As ExpertModel
    Public Property ExpertModel() As ExpertModel
        Get
            Return _ExpertModel
        End Get
        Set(ByVal value As ExpertModel)
            ' Handlers are detached from the old model's groups before the swap, since afterwards
            ' those groups can no longer be reached.
            If Not _FactIds Is Nothing AndAlso Not _ExpertModel Is Nothing Then
                RemoveFactHandlers()
            End If
            _ExpertModel = value
            If Not _FactIds Is Nothing Then
                InitFactHandlers()
            End If

        End Set
    End Property
    Private Sub RemoveFactHandlers()
        Dim fc As IFactCollection
        For Each kp As KeyValuePair(Of String, ParseLongID) In _FactIds
            fc = _ExpertModel.FactGroups.Item(kp.Value.GroupID)
            RemoveHandler fc.FactChanged, AddressOf FactChanged
        Next
    End Sub
    Private Sub InitFactHandlers()
        ' Gids makes each group subscribed once even when several tracked facts share it, so one
        ' change is not handled twice.
        Dim Gids As New List(Of String)
        Dim gid As String
        Dim fc As IFactCollection
        For Each kp As KeyValuePair(Of String, ParseLongID) In _FactIds
            gid = kp.Value.GroupID
            If Gids.Contains(gid) = False Then
                fc = _ExpertModel.FactGroups.Item(gid)
                AddHandler fc.FactChanged, AddressOf FactChanged
                Gids.Add(gid)
            End If
        Next
    End Sub
    Public Sub FactChanged(ByVal sender As Object, ByVal e As FactChangedEventArgs)
        ' A change counts only when both group and item ID match a tracked fact; the loop stops
        ' after the first notification is raised.
        For Each Pid As ParseLongID In _FactIds.Values
            If Pid.GroupID = e.GroupID Then
                If Pid.ID = e.Item.ID Then
                    Dim b As Boolean = Me.ConditionCollection.Evaluate(_ExpertModel.ActionServicehandler)
                    If _Value.HasValue = False OrElse _Value.Value <> b Then
                        _Value = b
                        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Value"))
                        Exit For
                    End If
                End If
            End If
        Next
    End Sub
    Public WriteOnly Property Fact() As ISimpleFact
        Set(ByVal value As ISimpleFact)
            If TypeOf (value) Is IQualifiers Then
                Me.ConditionCollection = CType(value, IQualifiers).Qualifiers
                ' GetFactIDs needs the model's action service handler, so ExpertModel must already
                ' be assigned.
                _FactIds = Me.ConditionCollection.GetFactIDs(_ExpertModel.ActionServicehandler)
                If _FactIds.Count > 0 Then
                    InitFactHandlers()
                End If
                _id = value.ID
            Else
                ' Only facts carrying qualifiers can be evaluated, so any other fact is rejected.
                Throw New System.ApplicationException("Fact needs to implement IQualifiers")
            End If
        End Set
    End Property
    Private _Value As System.Nullable(Of Boolean)
    Public Property Value() As Object Implements ISimpleFact.Value
        Get
            ' HasValue False marks the result as not yet computed; after that, FactChanged or the
            ' setter keeps the cached value current.
            If _Value.HasValue = False Then
                _Value = Me.ConditionCollection.Evaluate(_ExpertModel.ActionServicehandler)
            End If
            Return _Value
        End Get
        Set(ByVal value As Object)
            ' A written value overrides the evaluated one until the next relevant FactChanged
            ' recalculates it.
            _Value = CBool(value)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Value"))
        End Set
    End Property

    Private _Id As String
    Public Property ID() As String Implements ISimpleFact.ID, IInvocationID.ID
        Get
            Return _Id
        End Get
        Set(ByVal value As String)
            _Id = value
        End Set
    End Property
    Private _FactIds As Dictionary(Of String, ParseLongID)
    Public Property FactIDs() As System.Collections.Generic.Dictionary(Of String, Renvetro.Fact.ParseLongID) Implements IInvocationID.FactIDs
        Get
            Return _FactIds
        End Get
        Set(ByVal value As System.Collections.Generic.Dictionary(Of String, Renvetro.Fact.ParseLongID))
            _FactIds = value
        End Set
    End Property
End Class
