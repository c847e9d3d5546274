' Defines facts that each expose one Value, most of which raise PropertyChanged("Value") when
' their inputs change so that bound consumers read it again. ExclusiveIf returns the Result of the
' first matching If. FactExpression combines boolean facts with AND or OR. FactReplaceText fills
' #name# placeholders from data sources. IsReady and Modified wrap plan items and settings. The
' Fact and GetFact markup extensions resolve facts by ID. Change notices pass along a chain: a
' source fact's Value change makes its If raise ConditionalResult, and ExclusiveIf turns that into
' its own Value change.
Imports Renvetro.Xamlish
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports Renvetro.Expert
Imports Renvetro.Fact
Imports Renvetro.Data

''' <summary>
''' An ordered list of If entries. Handlers are attached on Add and detached on Clear, Remove,
''' RemoveAt and RemoveRange, so only entries still in the list raise Value changes here.
''' </summary>
Public Class ExclusiveIf
    Inherits ArrayList
    Implements INotifyPropertyChanged
    Implements ISimpleFact
    Implements IDisposable

    Public Overrides Function Add(ByVal value As Object) As Integer
        ' DirectCast throws InvalidCastException for anything that is not an If, so the list holds
        ' only If entries.
        Dim Entry As [If] = DirectCast(value, [If])
        AddHandler Entry.PropertyChanged, AddressOf OnChanged
        Return MyBase.Add(Entry)
    End Function

    Private Sub OnChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        ' An If raises ConditionalResult when its fact's Value changes. That can change which
        ' entry matches first, so it is reported as a change of this list's Value.
        If e.PropertyName = "ConditionalResult" Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Value"))
        End If
    End Sub

    Public Overrides Sub Clear()
        Dim Entry As [If]
        ' Handlers must be detached before MyBase.Clear, because after the clear the entries can
        ' no longer be enumerated.
        For Each Entry In Me
            RemoveHandler Entry.PropertyChanged, AddressOf OnChanged
        Next
        MyBase.Clear()
    End Sub

    Public Overrides Sub Remove(ByVal obj As Object)
        Dim Entry As [If] = DirectCast(obj, [If])
        RemoveHandler Entry.PropertyChanged, AddressOf OnChanged
        MyBase.Remove(obj)
    End Sub

    Public Overrides Sub RemoveAt(ByVal index As Integer)
        ' Routed through Remove so that the entry's handler is detached as well.
        Remove(Me(index))
    End Sub

    Public Overrides Sub RemoveRange(ByVal index As Integer, ByVal count As Integer)
        Dim i As Integer
        ' Removes from the end backwards so the remaining indices stay valid; for example, index 2
        ' and count 3 removes 4, then 3, then 2.
        For i = index + count - 1 To index Step -1
            RemoveAt(i)
        Next
    End Sub

    Public Event PropertyChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Property ID() As String Implements Renvetro.Fact.ISimpleFact.ID
        Get
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property Value() As Object Implements Renvetro.Fact.ISimpleFact.Value
        Get
            Dim Entry As [If]
            For Each Entry In Me
                ' Entries are tested in Add order and the first one with no Fact or a true
                ' condition wins, so an entry with no Fact acts as a default. With [If(A, Result
                ' "x"), If(no fact, Result "y")], A matching gives "x" and otherwise "y". This
                ' returns Result, never ElseResult, and falls through to Nothing when nothing
                ' matches.
                If Entry.Fact Is Nothing OrElse Entry.EvaluateCondition Then
                    Return Entry.Result
                End If
            Next
        End Get
        Set(ByVal value As Object)

        End Set
    End Property

#Region "IDisposable Support"
    ' To detect redundant calls
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            ' Entries are cleared, which detaches their handlers, only for an explicit Dispose.
            ' The disposed flag is set in either case.
            If disposing Then
                Clear()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

''' <summary>
''' Markup extension that resolves FactId through Facts and can create a missing fact with a default
''' value.
''' </summary>
Public Class Fact
    Implements IMarkupExtension
    Public DefaultValue As String
    Public Type As String
    Public FactId As String

    Public Facts As IGetFact

    Public Function GetFact() As ISimpleFact
        Dim Result As ISimpleFact
        Result = Facts.GetFact(FactId)
        ' Creation happens only for a FactGroupCollection provider, and only when a DefaultValue
        ' or Type is given; otherwise a missing fact yields Nothing.
        If Result Is Nothing AndAlso TypeOf Facts Is Renvetro.Fact.FactGroupCollection Then
            If DefaultValue IsNot Nothing OrElse Type IsNot Nothing Then
                Dim Group As IFactCollection
                Dim NewFact As IFact
                ' FactId has the form "group/id". The split count of 2 keeps any further slashes
                ' in the ID, so "g/a/b" gives group "g" and ID "a/b".
                Dim A() As String = FactId.Split("/".ToCharArray, 2)
                Dim MyType As System.Type
                Group = DirectCast(Facts, Renvetro.Fact.FactGroupCollection)(A(0))
                NewFact = Group.Add(A(1))
                If Type IsNot Nothing Then
                    MyType = System.Type.GetType(Type)
                    ' Boolean defaults are written as integers and parsed first: "1" becomes 1,
                    ' and ChangeType gives True; "0" gives False.
                    If MyType Is GetType(Boolean) Then
                        NewFact.Value = Convert.ChangeType(Integer.Parse(DefaultValue), MyType)
                    Else
                        ' Other types convert straight from the string, for example Type
                        ' "System.Int32" with DefaultValue "5" gives 5.
                        NewFact.Value = Convert.ChangeType(DefaultValue, MyType)
                    End If
                Else
                    NewFact.Value = DefaultValue
                End If
                ' The new fact is passed to Group.Save before it is returned, so later lookups
                ' find it instead of creating it again.
                Group.Save(NewFact)
                Result = NewFact
            End If
        End If
        ' Refresh handling is added to every IFact returned, whether it was found or newly
        ' created.
        If TypeOf Result Is IFact Then
            DirectCast(Result, IFact).AddHandlerForRefresh()
        End If
        Return Result
    End Function

    Public Overridable Function ProvideValue() As Object Implements IMarkupExtension.ProvideValue
        Return GetFact()
    End Function
End Class


''' <summary>
''' Dictionary-backed provider that never returns Nothing. An unknown ID gets a new StaticFact that
''' is stored, so repeated lookups of that ID return the same instance.
''' </summary>
Public Class FactCollection
    Inherits Dictionary(Of String, ISimpleFact)
    Implements IGetFact
    Public Function GetFact(ByVal ID As String) As ISimpleFact Implements IGetFact.GetFact
        If Not ContainsKey(ID) Then
            Dim NewFact As New StaticFact

            Add(ID, NewFact)
            Return NewFact
        Else
            Return Me.Item(ID)
        End If
    End Function

End Class

<DefaultProperty("Facts")> Public Class FactDataSource
    Implements IGetFact
    Public Facts As New List(Of ISimpleFact)

    ''' <summary>
    ''' Linear search by ID in list order, where the first match wins. The function ends without a
    ''' Return when no fact matches, so it yields Nothing.
    ''' </summary>
    Public Function GetFact(ByVal ID As String) As ISimpleFact Implements IGetFact.GetFact
        Dim Candidate As ISimpleFact
        For Each Candidate In Facts
            If Candidate.ID = ID Then
                Return Candidate
            End If
        Next
    End Function
End Class

Public Class FactExpression
    Inherits ArrayList
    Implements INotifyPropertyChanged
    Implements ISimpleFact

    Public [Not] As Boolean = False
    Public Overrides Function Add(ByVal value As Object) As Integer
        ' Each item must implement INotifyPropertyChanged, or the cast throws before the item is
        ' added.
        AddHandler (DirectCast(value, INotifyPropertyChanged)).PropertyChanged, AddressOf Me.FactChanged
        Return MyBase.Add(value)
    End Function

    ''' <summary>
    ''' 0 means AND over the items and 1 means OR.
    ''' </summary>
    Public Comparison As Integer = 0

    Public Sub FactChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        If e.PropertyName = "Value" Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Value"))
        End If
    End Sub

    Public Property Value() As Object Implements Renvetro.Fact.ISimpleFact.Value
        Get
            Dim Result As Boolean
            ' Seeds the identity element: True for AND and False for OR. An empty list therefore
            ' gives True for AND and False for OR. Any other Comparison leaves False, and the loop
            ' does not change it.
            Select Case Comparison
                Case 0
                    Result = True
                Case 1
                    Result = False
            End Select

            For Each NewFact As Renvetro.Fact.ISimpleFact In Me
                Select Case Comparison
                    Case 0
                        ' Each item's Value must be a boxed Boolean, or DirectCast throws.
                        Result = Result And DirectCast(NewFact.Value, Boolean)
                        ' Stops at the first value that settles the result. AND over [True, False,
                        ' True] stops at the second item with False, and with Not set the result
                        ' is True.
                        If Not Result Then Exit For
                    Case 1
                        Result = Result Or DirectCast(NewFact.Value, Boolean)
                        If Result Then Exit For
                End Select
            Next

            If [Not] = True Then
                Result = Not Result
            End If
            Return Result
        End Get
        Set(ByVal value As Object)
            Throw New ApplicationException("Property is readonly")
        End Set
    End Property


    Public Event PropertyChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Property ID() As String Implements Renvetro.Fact.ISimpleFact.ID
        Get
        End Get
        Set(ByVal value As String)

        End Set
    End Property
End Class

''' <summary>
''' A string whose Value is Text with each #name# replaced by the value of the fact of that name.
''' </summary>
<DefaultProperty("Text")> Public Class FactReplaceText
    Implements INotifyPropertyChanged
    Implements ISimpleFact
    Public DataSources As New List(Of IGetFact)
    Public Text As String

    Dim CachedFacts As New List(Of ISimpleFact)

    ''' <summary>
    ''' Collects the names between pairs of '#'. For "Hi #a# and #b#", the first '#' is at 3 and the
    ''' name length is 1, giving "a", and the search resumes at 6. The next '#' is at 11, giving
    ''' "b", and the search resumes at 14, past the end, so the result is [a, b]. Text with no '#'
    ''' gives an empty list.
    ''' </summary>
    Private Function GetVariables(ByVal Text As String) As System.Collections.ArrayList
        If Text.Contains("#") Then
            Dim Names As New System.Collections.ArrayList
            Dim Start As Integer = 0
            Dim SubString As String = Text.Substring(Start)
            While SubString.Contains("#")
                Start = Text.IndexOf("#", Start)
                Dim Length As Integer = Text.Substring(Start + 1).IndexOf("#")
                Names.Add(Text.Substring(Start + 1, Length))
                Start = Start + Length + 2
                SubString = Text.Substring(Start)
            End While
            Return Names
        Else
            Return New ArrayList
        End If
    End Function


    Public Event PropertyChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Property ID() As String Implements Renvetro.Fact.ISimpleFact.ID
        Get
        End Get
        Set(ByVal value As String)

        End Set
    End Property


    Public Property Value() As Object Implements Renvetro.Fact.ISimpleFact.Value
        Get
            ' Every read drops the previous subscriptions and subscribes only to the facts used
            ' this time, so later changes to those facts raise Value again.
            For Each Cached As ISimpleFact In CachedFacts
                RemoveHandler DirectCast(Cached, INotifyPropertyChanged).PropertyChanged, AddressOf Fact_PropertyChanged
            Next
            CachedFacts.Clear()
            Dim St As String = Text
            For Each Variable As String In GetVariables(St)
                ' Data sources are tried in list order, and the first one returning a fact with a
                ' non-null value supplies the text. A source returning Nothing is skipped. A found
                ' fact whose value is Nothing throws instead of falling back to the next source.
                For Each DS As IGetFact In DataSources
                    Dim Fact As ISimpleFact = DS.GetFact(Variable)
                    If TypeOf Fact Is INotifyPropertyChanged Then
                        CachedFacts.Add(Fact)
                        AddHandler DirectCast(Fact, INotifyPropertyChanged).PropertyChanged, AddressOf Fact_PropertyChanged
                    End If
                    If Fact IsNot Nothing Then
                        Dim Val As Object = Fact.Value
                        If Val IsNot Nothing Then
                            ' Replace substitutes every occurrence of the placeholder at once.
                            St = St.Replace("#" & Variable & "#", Val.ToString)
                            Exit For
                        Else
                            Throw New ApplicationException("FactValue for variable: '" & Variable & "' is nothing.")
                        End If

                    End If
                Next
            Next
            Return St
        End Get
        Set(ByVal value As Object)
            Throw New ApplicationException("You can't set the value of a ReplaceText object")
        End Set
    End Property

    Private Sub Fact_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        If e.PropertyName = "Value" Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Value"))
        End If
    End Sub

End Class

''' <summary>
''' Markup extension that returns the provider's fact as it stands, with no creation and no refresh
''' handler.
''' </summary>
<DefaultProperty("FactProvider")> Public Class GetFact
    Implements IMarkupExtension
    Public FactId As String

    Public FactProvider As IGetFact
    Public Function ProvideValue() As Object Implements IMarkupExtension.ProvideValue
        Return FactProvider.GetFact(FactId)
    End Function
End Class

''' <summary>
''' One condition: compares the value of Fact with Value (default True), with Not inverting the
''' outcome, and exposes Result or ElseResult through ConditionalResult.
''' </summary>
<DefaultProperty("Result")> Public Class [If]
    Implements INotifyPropertyChanged

    Private _Fact As ISimpleFact
    Public Function EvaluateCondition() As Boolean
        ' Without a fact the condition is false, so ConditionalResult gives ElseResult.
        If _Fact Is Nothing Then
            Return False
        End If
        Dim FactValue As Object = _Fact.Value
        Dim IfValue As Object


        ' Value is brought to the fact's runtime type before comparing. A Boolean fact against the
        ' string "1" parses it as an integer, giving True. An Integer fact 5 against the string
        ' "5" converts through ChangeType to 5, which is equal.
        If FactValue.GetType Is Value.GetType Then
            IfValue = Value
        ElseIf TypeOf FactValue Is Boolean AndAlso TypeOf Value Is String Then
            IfValue = Convert.ToBoolean(Integer.Parse(DirectCast(Value, String)))
        Else
            IfValue = Convert.ChangeType(Value, FactValue.GetType)
        End If
        Dim IsEqual As Boolean

        ' Equals on the boxed values compares by value, so two separately boxed 5s are equal.
        IsEqual = FactValue.Equals((IfValue))
        If [Not] = True Then
            Return Not IsEqual
        Else
            Return IsEqual
        End If

    End Function
    Public [Not] As Boolean
    Public Value As Object = True
    Public Result As Object

    Public Event PropertyChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public ReadOnly Property ConditionalResult() As Object
        Get
            If EvaluateCondition() Then
                Return Result
            Else
                Return ElseResult
            End If
        End Get
    End Property


    Public ElseResult As Object

    Public Property Fact() As ISimpleFact
        Get
            Return _Fact
        End Get
        Set(ByVal value As ISimpleFact)
            ' Assigning the WithEvents field detaches the handler from the previous fact and
            ' attaches it to the new one. A fact without INotifyPropertyChanged gives no change
            ' notices.
            _Fact = value
            If TypeOf _Fact Is INotifyPropertyChanged Then
                NotifyFact = DirectCast(_Fact, INotifyPropertyChanged)
            Else
                NotifyFact = Nothing
            End If
        End Set
    End Property

    Private WithEvents NotifyFact As INotifyPropertyChanged

    Private Sub NotifyFact_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles NotifyFact.PropertyChanged
        If e.PropertyName = "Value" Then
            ' Reported as ConditionalResult, which is the name ExclusiveIf listens for.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("ConditionalResult"))
        End If
    End Sub

End Class

''' <summary>
''' An If whose fact is found by ID. Facts must be set before FactId, because the FactId setter
''' looks the fact up right away.
''' </summary>
Public Class IfFact
    Inherits [If]

    Public Facts As IGetFact
    Private _FactId As String
    Public Property FactId() As String
        Get
            Return _FactId
        End Get
        Set(ByVal value As String)
            _FactId = value
            Fact = Facts.GetFact(_FactId)
            If TypeOf Fact Is IFact Then
                DirectCast(Fact, IFact).AddHandlerForRefresh()
            End If
        End Set
    End Property
End Class

''' <summary>
''' Exposes whether a plan item is ready, and raises Value when any fact its readiness depends on
''' changes.
''' </summary>
<DefaultProperty("PlanItem")> Public Class IsReady
    Implements ISimpleFact
    Implements INotifyPropertyChanged
    Implements IInvocationID

    Public Event PropertyChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Sub New()
    End Sub

    Public Sub New(ByVal PlanItem As PlanItem, ByVal ExpertModel As ExpertModel)
        ' ExpertModel is set first so the PlanItem setter can read
        ' _ExpertModel.ActionServicehandler.
        Me.ExpertModel = ExpertModel
        Me.PlanItem = PlanItem
    End Sub

    Private _ExpertModel As ExpertModel
    Public Property ExpertModel() As ExpertModel
        Get
            Return _ExpertModel
        End Get
        Set(ByVal value As ExpertModel)
            ' Either setter can complete setup: whichever of ExpertModel and PlanItem is set
            ' second computes FactIDs and subscribes to the fact groups.
            _ExpertModel = value
            If _PlanItem IsNot Nothing AndAlso _ExpertModel IsNot Nothing Then
                FactIDs = _PlanItem.IsReady.GetFactIDs(_ExpertModel.ActionServicehandler)
            End If
            If FactIDs IsNot Nothing Then
                InitFactHandlers()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Raises Value at most once per notice, when the changed group and item ID match any tracked
    ''' fact.
    ''' </summary>
    Public Sub FactChanged(ByVal sender As Object, ByVal e As FactChangedEventArgs)
        Dim FactId As ParseLongID
        For Each FactId In _FactIds.Values
            If FactId.GroupID = e.GroupID AndAlso FactId.ID = e.Item.ID Then
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Value"))
                Exit For
            End If
        Next
    End Sub

    Private Sub InitFactHandlers()
        ' Subscribes once per distinct group. Fact IDs in groups A, A and B give two
        ' subscriptions, and FactChanged then filters by item ID.
        Dim SubscribedGroups As New List(Of String)
        Dim Group As IFactCollection
        Dim GroupId As String
        For Each Pair As KeyValuePair(Of String, ParseLongID) In _FactIds
            GroupId = Pair.Value.GroupID
            If Not SubscribedGroups.Contains(GroupId) Then
                SubscribedGroups.Add(GroupId)
                Group = _ExpertModel.FactGroups(GroupId)
                AddHandler Group.FactChanged, AddressOf FactChanged
            End If
        Next
    End Sub

    Private _PlanItem As PlanItem
    Public Property PlanItem() As PlanItem
        Get
            Return _PlanItem
        End Get
        Set(ByVal value As PlanItem)
            _PlanItem = value
            If _ExpertModel IsNot Nothing Then
                FactIDs = value.IsReady.GetFactIDs(_ExpertModel.ActionServicehandler)
                InitFactHandlers()
            End If
        End Set
    End Property

    Public Property ID() As String Implements IInvocationID.ID, Renvetro.Fact.ISimpleFact.ID
        Get
            Return _PlanItem.ID
        End Get
        Set(ByVal value As String)
            Throw New ApplicationException("Can't set Id on IsReady object")
        End Set
    End Property

    Public Property Value() As Object Implements Renvetro.Fact.ISimpleFact.Value
        Get
            ' Readiness latches. After the first true evaluation, WasReady is set and passed to
            ' Save(False), and later reads return True without evaluating again.
            If _PlanItem.WasReady Then Return True
            If _PlanItem.IsReady.Evaluate(_ExpertModel.ActionServicehandler) Then
                _PlanItem.WasReady = True
                _PlanItem.Save(False)
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Object)
            Throw New ApplicationException("IsReady state can only be set by setting the underlying plansetting IsModified properties")
        End Set
    End Property
    Private _FactIds As Dictionary(Of String, ParseLongID)

    Public Property FactIDs() As Dictionary(Of String, ParseLongID) Implements IInvocationID.FactIDs
        Get
            Return _FactIds
        End Get
        Set(ByVal value As Dictionary(Of String, ParseLongID))
            _FactIds = value
        End Set
    End Property

End Class

''' <summary>
''' Exposes a setting's IsModified flag as a fact's Value. The WithEvents field turns IsModified
''' changes into Value changes.
''' </summary>
<DefaultProperty("Setting")> Public Class Modified
    Implements ISimpleFact
    Implements INotifyPropertyChanged


    Public Event PropertyChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public WithEvents Setting As SettingItemQualify
    Private Sub Setting_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles Setting.PropertyChanged
        If e.PropertyName = "IsModified" Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Value"))
        End If
    End Sub


    Public Property ID() As String Implements Renvetro.Fact.ISimpleFact.ID
        Get
        End Get
        Set(ByVal value As String)

        End Set
    End Property


    Public Property Value() As Object Implements Renvetro.Fact.ISimpleFact.Value
        Get
            Return Setting.IsModified
        End Get
        Set(ByVal value As Object)
            ' Only a boxed Boolean is accepted; DirectCast throws for any other type.
            Setting.IsModified = DirectCast(value, Boolean)
        End Set
    End Property

End Class
