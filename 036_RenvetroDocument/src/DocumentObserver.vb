' Connects a DocumentContext to an IDocumentHelper. It points the context's document pointer at
' the helper and handles the context's open, create, initialize and close events through the
' helper. Conversion on BeforeOpen runs inline when ProgressUI is Nothing; otherwise it runs on a
' BackgroundWorker while ProgressUI shows, and an exception captured by the task is rethrown
' afterwards. Initialization rebuilds the document's expert model: rule groups merged from the
' helper's default and document rules, data items linked to those rules through EvaluateRule
' conditions, then trigger groups. Handlers use _DocumentHelper without checks, so both sides must
' be set before the context raises events.
Imports Renvetro.Expert

Public Class DocumentObserver

    ''' <summary>
    ''' Raised at the start of the BeforeOpen handler, before conversion runs.
    ''' </summary>
    Event BeforeConversion(ByVal sender As Object, ByVal e As DocumentLoadEventArgs)
    ''' <summary>
    ''' Raised in the Finally block of the BeforeOpen handler, so it fires after a successful,
    ''' cleared or thrown conversion alike.
    ''' </summary>
    Event AfterConversion(ByVal sender As Object, ByVal e As DocumentLoadEventArgs)

    ''' <summary>
    ''' When Nothing, conversion runs synchronously on the caller's thread; when set, conversion
    ''' moves to a background worker and this UI is driven through Init, Go and Stop.
    ''' </summary>
    Public ProgressUI As IProgressUI
    ''' <summary>
    ''' Holds the running conversion only between BeforeOpen and the worker's completion; the
    ''' Finally block clears it, so it is Nothing outside a background conversion.
    ''' </summary>
    Private DocumentActionTask As DocumentActionTask

    ''' <summary>
    ''' WithEvents lets the Handles clauses below follow whichever context is assigned, including
    ''' one set through the property.
    ''' </summary>
    Private WithEvents _DocumentContext As DocumentContext
    Private _DocumentHelper As IDocumentHelper

    Sub New()

    End Sub

    ''' <summary>
    ''' DocumentHelper must not be Nothing here, because the next lines dereference it immediately.
    ''' </summary>
    Sub New(ByVal DocumentContext As DocumentContext, ByVal DocumentHelper As IDocumentHelper)
        _DocumentContext = DocumentContext
        _DocumentHelper = DocumentHelper
        _DocumentHelper.DocumentContext = _DocumentContext

        SetDocumentObjectPointer()
    End Sub

    ''' <summary>
    ''' Setting the context pushes it into the helper when one exists and relinks the document
    ''' pointer, so context and helper may be assigned in either order.
    ''' </summary>
    Public Property DocumentContext() As DocumentContext
        Get
            Return _DocumentContext
        End Get
        Set(ByVal Value As DocumentContext)
            _DocumentContext = Value
            If Not _DocumentHelper Is Nothing Then
                _DocumentHelper.DocumentContext = _DocumentContext
            End If

            SetDocumentObjectPointer()
        End Set
    End Property

    Public Property DocumentHelper() As IDocumentHelper
        Get
            Return _DocumentHelper
        End Get
        Set(ByVal Value As IDocumentHelper)
            _DocumentHelper = Value
            If Not _DocumentContext Is Nothing Then
                _DocumentHelper.DocumentContext = _DocumentContext
            End If

            SetDocumentObjectPointer()
        End Set
    End Property

    ''' <summary>
    ''' Binds the context's GetDocumentPointer to the current helper's GetDocumentObject, but only
    ''' once both are set; both property setters call it, so the delegate follows the latest helper.
    ''' </summary>
    Private Sub SetDocumentObjectPointer()
        If Not _DocumentContext Is Nothing And Not _DocumentHelper Is Nothing Then
            _DocumentContext.GetDocumentPointer = New GetDocumentDelegate(AddressOf _DocumentHelper.GetDocumentObject)

        End If
    End Sub

    ''' <summary>
    ''' Runs on the worker thread; failures are read back afterwards from DocumentActionTask.ex by
    ''' the BeforeOpen handler.
    ''' </summary>
    Private Sub BackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        DocumentActionTask.Go()
    End Sub

    ''' <summary>
    ''' Pairs with the ProgressUI.Init and Go calls made before the worker starts.
    ''' </summary>
    Private Sub BackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        ProgressUI.Stop()

    End Sub

    ''' <summary>
    ''' Converts the document being opened. A DocumentActionException, including one rethrown from
    ''' the worker, is absorbed by setting e.Document to Nothing; any other exception propagates
    ''' after the Finally block runs.
    ''' </summary>
    Private Sub _DocumentContext_BeforeOpen(ByVal sender As Object, ByVal e As Renvetro.Document.DocumentLoadEventArgs) Handles _DocumentContext.BeforeOpen
        Try
            RaiseEvent BeforeConversion(Me, e)

            If ProgressUI Is Nothing Then
                _DocumentHelper.Conversion.Run(e)
            Else
                DocumentActionTask = New DocumentActionTask(_DocumentHelper.Conversion, e)
                Try
                    Dim BackgroundWorker As New System.ComponentModel.BackgroundWorker
                    AddHandler BackgroundWorker.DoWork, AddressOf BackgroundWorker_DoWork
                    AddHandler BackgroundWorker.RunWorkerCompleted, AddressOf BackgroundWorker_RunWorkerCompleted

                    ProgressUI.Init()
                    BackgroundWorker.RunWorkerAsync()
                    ' The code after this call reads the task's captured exception, so it relies
                    ' on Go not returning before the worker has finished.
                    ProgressUI.Go()

                    ' Handlers are detached so the worker holds no delegates back to this
                    ' observer.
                    RemoveHandler BackgroundWorker.RunWorkerCompleted, AddressOf BackgroundWorker_RunWorkerCompleted
                    RemoveHandler BackgroundWorker.DoWork, AddressOf BackgroundWorker_DoWork

                    BackgroundWorker = Nothing

                    ' Rethrows on the opening thread an exception the worker captured, so the
                    ' Catch below and the caller see it as if the conversion had run inline.
                    If Not DocumentActionTask.ex Is Nothing Then
                        Throw DocumentActionTask.ex
                    End If
                Finally
                    DocumentActionTask = Nothing
                End Try
            End If
        Catch ex As DocumentActionException
            e.Document = Nothing

        Finally
            ' Delayed instructions run after AfterConversion whatever the outcome; only items
            ' implementing IDelayedInstructionAction are executed, and any others are skipped.
            RaiseEvent AfterConversion(Me, e)

            Dim Item As IDelayedInstruction
            For Each Item In e.DelayedInstructions
                If TypeOf Item Is IDelayedInstructionAction Then
                    CType(Item, Renvetro.Document.IDelayedInstructionAction).Go()
                End If
            Next
        End Try
    End Sub

    ''' <summary>
    ''' Order matters: the optional init action runs first, then DataItemInfo is copied from the
    ''' helper, then rules are built before triggers.
    ''' </summary>
    Private Sub _DocumentContext_OnDocumentInitialize(ByVal sender As Object, ByVal e As Renvetro.Document.DocumentEventArgs) Handles _DocumentContext.OnDocumentInitialize
        Dim DocumentInitAction As IDocumentAction = _DocumentHelper.DocumentInitAction
        If Not DocumentInitAction Is Nothing Then
            DocumentInitAction.Run(e)
        End If

        e.Document.DataItemInfo = _DocumentHelper.DataItemInfo

        ApplyRules(e.Document)
        ApplyTriggers(e.Document)

    End Sub

    ''' <summary>
    ''' The document's Data must contain a "PlanSettings" setting group with a "DocumentType" item,
    ''' and the rules dictionary must already hold "Qualifiers", "Settings" and "IsReady" entries,
    ''' or the lookups below throw.
    ''' </summary>
    Private Sub ApplyRules(ByVal Document As IDocument)
        Document.ContentModel.ExpertModel.RuleGroups.Clear()

        Dim Rules As Dictionary(Of String, Renvetro.Expert.IRuleCollection) = _DocumentHelper.DefaultRules
        Dim DocumentRules As DocumentRules = Me._DocumentHelper.DocumentRules
        Dim CurrentDocumentSetting As Renvetro.Data.SettingItem = _
            CType(Document.ContentModel.Data.SettingGroups("PlanSettings"), Renvetro.Data.ISettingItemCollection)("DocumentType")

        CType(CurrentDocumentSetting, Renvetro.Data.DataItem).AddHandlerForRefresh()

        ' Replaces the "Qualifiers" and "Settings" entries of the dictionary obtained from
        ' DefaultRules with merged collections before any data item is pointed at them.
        DocumentObserver.UpdateRules("Qualifiers", Rules, DocumentRules, CurrentDocumentSetting, True)
        DocumentObserver.UpdateRules("Settings", Rules, DocumentRules, CurrentDocumentSetting, True)
        ' Links data-group items' Qualifiers and IsReady conditions, and setting-group items'
        ' Qualifiers, to rules of the matching group.
        DocumentObserver.UpdateRulePointers( _
            Document, Document.ContentModel.Data.DataGroups, Rules, "Qualifiers", AddressOf GetQualifiers)
        DocumentObserver.UpdateRulePointers( _
            Document, Document.ContentModel.Data.DataGroups, Rules, "IsReady", AddressOf GetIsReady)
        DocumentObserver.UpdateRulePointers( _
            Document, Document.ContentModel.Data.SettingGroups, Rules, "Settings", AddressOf GetSettingQualifiers)

        If Not Rules Is Nothing Then
            Dim Rule As Renvetro.Expert.IRuleCollection
            For Each Rule In Rules.Values
                Document.ContentModel.ExpertModel.RuleGroups.Add(Rule)
            Next
        End If
    End Sub

    ''' <summary>
    ''' For any other item type the function ends without a Return and yields Nothing, which
    ''' UpdateRulePointers treats as "skip this item".
    ''' </summary>
    Private Shared Function GetQualifiers(ByVal Item As Renvetro.Data.IDataItem) As ConditionCollection
        If TypeOf Item Is Renvetro.Data.DataItemQualify Then
            Return CType(Item, Renvetro.Data.DataItemQualify).Qualifiers
        End If
    End Function

    Private Shared Function GetIsReady(ByVal Item As Renvetro.Data.IDataItem) As ConditionCollection
        If TypeOf Item Is Renvetro.Data.DataItemQualify Then
            Return CType(Item, Renvetro.Data.DataItemQualify).IsReady
        End If
    End Function

    Private Shared Function GetSettingQualifiers(ByVal Item As Renvetro.Data.IDataItem) As ConditionCollection
        If TypeOf Item Is Renvetro.Data.SettingItemQualify Then
            Return CType(Item, Renvetro.Data.SettingItemQualify).Qualifiers
        End If
    End Function

    ''' <summary>
    ''' One selector per condition list lets the same loop in UpdateRulePointers serve Qualifiers,
    ''' IsReady and setting Qualifiers.
    ''' </summary>
    Private Delegate Function GetCondtions(ByVal Item As Renvetro.Data.IDataItem) As ConditionCollection

    ''' <summary>
    ''' For each item, ConditionID is the long ID of its group and item. If the rule group has a
    ''' rule with that ID, the item's conditions are made exactly one EvaluateRule whose LongRuleID
    ''' is the group plus ConditionID. If it has none, a single such pointer is removed. Only
    ''' changed items are saved.
    ''' </summary>
    Private Shared Sub UpdateRulePointers( _
            ByVal Document As IDocument, _
            ByVal Groups As IEnumerable, _
            ByVal Rules As Dictionary(Of String, Renvetro.Expert.IRuleCollection), _
            ByVal RuleGroup As String, _
            ByVal GetCondtionsPointer As GetCondtions)

        Dim DataItemCollection As Renvetro.Data.IDataItemCollection
        For Each DataItemCollection In Groups
            Try
                Dim Enumerator As System.Collections.IEnumerator = DataItemCollection.GetEnumerator
                Try
                    Dim DataItem As Renvetro.Data.IDataItem
                    While (Enumerator.MoveNext())

                        DataItem = CType(Enumerator.Current, Renvetro.Data.IDataItem)
                        Dim Conditions As Renvetro.Expert.ConditionCollection = GetCondtionsPointer.Invoke(DataItem)
                        If Not Conditions Is Nothing Then
                            Dim HasChanged As Boolean = False
                            'set data item => rule pointer

                            With Conditions
                                ' see if we need to add condition
                                Dim ConditionID = Renvetro.Fact.ParseLongID.GetLongID(DataItem.DataGroup.ID, DataItem.ID)
                                Dim longruleid = Renvetro.Fact.ParseLongID.GetLongID(RuleGroup, ConditionID)

                                ' Rules(RuleGroup) throws when the dictionary lacks that group
                                ' name.
                                If Rules(RuleGroup).Contains(ConditionID) Then

                                    ' Three cases: no conditions gets the pointer added; one
                                    ' matching EvaluateRule is left unchanged; any other contents
                                    ' are cleared and replaced by the pointer.
                                    If .Count = 0 Then

                                        Dim evalRule As New Renvetro.Expert.EvaluateRule
                                        evalRule.LongRuleID = longruleid
                                        Conditions.Add(evalRule)

                                        HasChanged = True

                                    ElseIf ( _
                                            .Count = 1 AndAlso _
                                            TypeOf .Item(0) Is Renvetro.Expert.EvaluateRule AndAlso _
                                            longruleid = CType(.Item(0), Renvetro.Expert.EvaluateRule).LongRuleID) Then
                                    Else
                                        'there is no way to test for the connection between data element and the rule.
                                        'Assume they are set properly

                                        Dim evalRule As New Renvetro.Expert.EvaluateRule
                                        evalRule.LongRuleID = longruleid

                                        .Clear()
                                        .Add(evalRule)

                                        HasChanged = True

                                    End If

                                ' With no matching rule, a stale pointer is removed only when it
                                ' is the sole condition; lists holding other conditions are left
                                ' alone.
                                ElseIf _
                                    .Count = 1 AndAlso _
                                    TypeOf .Item(0) Is Renvetro.Expert.EvaluateRule AndAlso _
                                    longruleid = CType(.Item(0), Renvetro.Expert.EvaluateRule).LongRuleID Then
                                    .Clear()

                                    HasChanged = True
                                End If
                            End With

                            If HasChanged = True Then
                                ' Items that are neither PlanItem nor SettingItemQualify must
                                ' implement IEditableFact, or the cast below throws.
                                If TypeOf DataItem Is Renvetro.Data.PlanItem Then
                                    CType(DataItem, Renvetro.Data.PlanItem).Save(False)
                                ElseIf TypeOf DataItem Is Renvetro.Data.SettingItemQualify Then
                                    CType(DataItem, Renvetro.Data.SettingItemQualify).SaveInternal()
                                Else
                                    CType(DataItem, Renvetro.Fact.IEditableFact).Save()
                                End If
                            End If
                        End If
                    End While
                Finally
                    ' The enumerator is disposed even when enumeration or a save fails.
                    If TypeOf Enumerator Is IDisposable Then
                        CType(Enumerator, IDisposable).Dispose()
                    End If
                End Try

            Catch ex As Exception
                ' Any failure in a group, including a save, is rethrown with the group's ID and
                ' item count wrapped around the original exception.
                Throw New ApplicationException( _
                    "DataGroup '" & DataItemCollection.ID & "' cannot enumerate. Count = " & DataItemCollection.Count, ex)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Removing before adding avoids the duplicate-key exception from Dictionary.Add while
    ''' replacing the entry.
    ''' </summary>
    Private Shared Sub UpdateRules( _
        ByVal Id As String, _
        ByVal Rules As Dictionary(Of String, Renvetro.Expert.IRuleCollection), _
        ByVal DocumentRules As DocumentRules, _
        ByVal CurrentDocumentSetting As Renvetro.Data.SettingItem, _
        ByVal AutoRefresh As Boolean)

        Dim Rule As Renvetro.Data.RuleItemCollection = GetQualificationRules(DocumentRules, CurrentDocumentSetting, AutoRefresh)

        MergeQualificationRules(Rules(Id), Rule)

        Rules.Remove(Id)
        Rules.Add(Id, Rule)
    End Sub

    ''' <summary>
    ''' Builds one RuleItem per template name, collecting the Keys of every DocumentRule that lists
    ''' that template into one ConditionGrouping on the DocumentType setting. For example, A listing
    ''' T1 and T2 and B listing T1 gives T1 with group [A, B] and T2 with group [A].
    ''' </summary>
    Private Shared Function GetQualificationRules( _
        ByVal DocumentRules As DocumentRules, _
        ByVal CurrentDocumentSetting As Renvetro.Data.SettingItem, _
        ByVal AutoRefresh As Boolean) As Renvetro.Data.RuleItemCollection

        Dim DocumentRuleBase As New Renvetro.Data.RuleItemCollection
        Dim ParseLongID As New Renvetro.Fact.ParseLongID(CType(CurrentDocumentSetting, Renvetro.Data.DataItem).LongID)
        For Each DocumentRule As Renvetro.Document.DocumentRule In DocumentRules

            For Each DocumentTemplateName As String In DocumentRule.Items
                If DocumentRuleBase.Contains(DocumentTemplateName) Then
                    ' Conditions(0) is the ConditionGrouping created for this template when it was
                    ' first seen, since nothing else adds to these rules before return.
                    With CType(DocumentRuleBase(DocumentTemplateName).Conditions(0), Renvetro.Expert.ConditionGrouping)
                        .Group.Add(DocumentRule.Key)
                    End With
                Else
                    Dim Rule As New Renvetro.Data.RuleItem
                    Rule.Conditions = New Renvetro.Expert.ConditionCollection
                    Rule.ID = DocumentTemplateName

                    DocumentRuleBase.Add(Rule)

                    Dim Condition As New Renvetro.Expert.ConditionGrouping
                    Condition.Fact = CurrentDocumentSetting
                    ' Both callers in this class pass True, so ParseLongId is always set here.
                    If AutoRefresh Then
                        Condition.ParseLongId = ParseLongID
                    End If

                    Condition.Group = New ArrayList
                    Condition.Group.Add(DocumentRule.Key)
                    Rule.Conditions.Add(Condition)
                End If

            Next
        Next
        Return DocumentRuleBase
    End Function

    ''' <summary>
    ''' The result takes the base collection's Id. A base rule whose ID also appears in the document
    ''' rules has its Conditions added to that rule; other base rules are added as they are, so they
    ''' must be RuleItem instances.
    ''' </summary>
    Private Shared Sub MergeQualificationRules( _
        ByVal BaseRules As Renvetro.Expert.IRuleCollection, _
        ByVal DocumentRules As Renvetro.Data.RuleItemCollection)
        CType(DocumentRules, Renvetro.Data.DataItemCollection(Of Renvetro.Data.RuleItem)).Id = BaseRules.Id
        For Each Rule As Renvetro.Expert.IRule In BaseRules
            If DocumentRules.Contains(Rule.ID) Then
                Dim DocumentRulesRule As Renvetro.Data.RuleItem = DocumentRules(Rule.ID)
                DocumentRulesRule.Conditions.Add(CType(Rule, Renvetro.Data.RuleItem).Conditions)

            Else
                DocumentRules.Add(CType(Rule, Renvetro.Data.RuleItem))
            End If
        Next
    End Sub


    ''' <summary>
    ''' Trigger groups are cleared and refilled from the helper's DefaultTriggers unchanged; Nothing
    ''' leaves them empty.
    ''' </summary>
    Private Sub ApplyTriggers(ByVal Document As IDocument)
        document.ContentModel.ExpertModel.TriggerGroups.Clear()

        Dim Rules As Dictionary(Of String, ITriggerCollection) = _DocumentHelper.DefaultTriggers

        If Not Rules Is Nothing Then
            Dim Trigger As ITriggerCollection
            For Each Trigger In Rules.Values
                document.ContentModel.ExpertModel.TriggerGroups.Add(Trigger)
            Next
        End If
    End Sub

    ''' <summary>
    ''' For a new document the optional NewDocumentAction runs before the helper's InitDocument;
    ''' opening an existing one only calls InitDocument.
    ''' </summary>
    Private Sub _DocumentContext_OnCreate(ByVal sender As Object, ByVal e As Renvetro.Document.DocumentLoadEventArgs) Handles _DocumentContext.OnCreate
        Dim NewDocumentAction As IDocumentAction = _DocumentHelper.NewDocumentAction
        If Not NewDocumentAction Is Nothing Then
            NewDocumentAction.Run(e)
        End If

        _DocumentHelper.InitDocument(e.Document)
    End Sub

    Private Sub _DocumentContext_OnOpen(ByVal sender As Object, ByVal e As Renvetro.Document.DocumentLoadEventArgs) Handles _DocumentContext.OnOpen
        _DocumentHelper.InitDocument(e.Document)
    End Sub

    ''' <summary>
    ''' Closes the context's current document rather than anything taken from the event arguments.
    ''' </summary>
    Private Sub _DocumentContext_OnClose(ByVal sender As Object, ByVal e As System.EventArgs) Handles _DocumentContext.OnClose
        _DocumentHelper.CloseDocument(_DocumentContext.CurrentDocument)
    End Sub

End Class
