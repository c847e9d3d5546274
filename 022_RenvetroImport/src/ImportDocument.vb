' Imports items from another plan file into the current plan document through a wizard: pick a
' file, choose outline items, then finish. Opening a file loads its content model into
' ImportContentModel and fills the DocSelection view. As the view adds each node, BeforeAdd
' records in ImportProfile whether that item may overwrite its match or be added as new, and hides
' items allowed neither. On finish, Import prepares each selected item, applies its choice, merges
' all of them into the document, then places any items the current outline lacks; ImportedItems
' links source LongIDs to the resulting items for that last step.
Imports Renvetro.Data
Imports Renvetro.Document.Fenbetix
Imports Renvetro.Document
Imports Renvetro.Wizard
Imports Renvetro.Wizard.Views
Imports Renvetro.Views.Common
Imports Renvetro.Core
Imports Renvetro.Document.Menus
Imports Renvetro.HtmlContent
Imports System.ComponentModel
Imports System.IO
Imports Renvetro.Outline
Imports Renvetro.Tables

Public Class ImportDocument
    Implements IImportOption
    ''' <summary>
    ''' Content model of the opened file; it is Nothing until a file opens, and OpenSelctedFile
    ''' refuses to advance while it is Nothing.
    ''' </summary>
    Public ImportContentModel As ContentModel

    ''' <summary>
    ''' Optional action run on a freshly opened plan in ConvertPlan; it may replace the document it
    ''' is given.
    ''' </summary>
    Public Conversion As IDocumentAction
    Public DocumentHelper As Document.IDocumentHelper
    Protected _Description As String = "Opens your Business Plan Pro documents for importing."
    Protected _Key As String = "Document"
    Protected _Name As String = "Business Plan Pro Document"
    Protected _Filter As String = "Business Plan Pro Document (*.bpd; *.bpdx)|*.bpd;*.bpdx|All Files (*.*)|*.*"
    Protected _DefaultExt As String = ".bpd"

    Public Overrides Function ToString() As String
        Return _Name
    End Function

    Public Property Filter As String
        Get
            Return _Filter
        End Get
        Set(value As String)
            _Filter = value
        End Set
    End Property
    Public Property DefaultExt As String
        Get
            Return _DefaultExt
        End Get
        Set(value As String)
            _DefaultExt = value
        End Set
    End Property
    Public Property Document As Renvetro.Document.IDocument Implements IImportOption.Document
        Get
            Return _Document
        End Get
        Set(value As Renvetro.Document.IDocument)
            _Document = DirectCast(value, IPlanDocument)
        End Set
    End Property
    Public Property Description As String Implements IImportOption.Description
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

    Public Property Key As String Implements IImportOption.Key
        Get
            Return _Key
        End Get
        Set(value As String)
            _Key = value
        End Set
    End Property


    Public Property Name As String Implements IImportOption.Name
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property


    Public Property WizardSteps As IWizardSteps Implements IImportOption.WizardSteps
        Get
            If _WizardSteps Is Nothing Then
                _WizardSteps = GetWizard()
            End If
            Return _WizardSteps
        End Get
        Set(value As IWizardSteps)
            Throw New ApplicationException()
        End Set
    End Property

    Private _Document As Fenbetix.IPlanDocument
    Private _WizardSteps As SimpleWizardSteps
    ''' <summary>
    ''' Keyed by an item's LongID in the opened file. BeforeAdd adds one entry per LongID and
    ''' AddDataItems reads it, so every node reaching AddDataItems needs an entry.
    ''' </summary>
    Public ImportProfile As New Dictionary(Of String, ImportChoice)
    Private WithEvents SelectFileStep As SelectFile
    Public WithEvents DocSelection As NodeSelectionView
    Private WithEvents FinishImport As FinishImport

    Private Sub SelectFileStep_Advancing(ByVal sender As Object, ByVal CancelEventArgs As System.ComponentModel.CancelEventArgs) Handles SelectFileStep.Advancing
        CancelEventArgs.Cancel = Not OpenSelctedFile(Me.SelectFileStep.OpenFileDialog.FileName)
    End Sub

    Private Sub FinishImport_Advancing(ByVal sender As Object, ByVal CancelEventArgs As System.ComponentModel.CancelEventArgs) Handles FinishImport.Advancing
        CancelEventArgs.Cancel = Not Import()
    End Sub

    Private Function OpenSelctedFile(ByVal FileName As String) As Boolean
        ' An empty name means no file was picked, so the check falls back to a model already
        ' opened, such as one loaded from StartupInfo. A failed open returns False with no message
        ' from here.
        If Not String.IsNullOrEmpty(FileName) AndAlso Not OpenFile(FileName) Then Return False
        If ImportContentModel Is Nothing Then
            MessageBox.Show("You must select a file containing planning data to continue.")
            Return False
        End If
        Return True
    End Function

    Public Overridable Function OpenFile(ByVal FileName As String) As Boolean
        Dim EConversion As Renvetro.Document.IDocument
        If DocumentHelper Is Nothing Then
            EConversion = ConvertPlan(FileName)
        Else
            EConversion = DocumentHelper.GetDocument(FileName, "Import")
        End If
        If EConversion Is Nothing Then
            Return False
        Else
            ImportContentModel = EConversion.ContentModel
            ' DocSelection is created in GetWizard, so WizardSteps must be read before a file
            ' opens. The view pairs the opened model and its outline with the current document's
            ' DataItemInfo.
            DocSelection.Init(ImportContentModel, Document.DataItemInfo, EConversion.OutlineId)
            DocSelection.NodeSelector.AllItemsText = "Import all items"
            DocSelection.NodeSelector.SelectedItemsText = "Import only selected items:"
            Return True
        End If

    End Function

    Private Sub DocSelection_BeforeAdd(ByVal sender As Object, ByVal e As Renvetro.Data.OutlineFactoryEventArgs) Handles DocSelection.BeforeAdd
        BeforeAdd(sender, e)
    End Sub

    ''' <summary>
    ''' Decides once per LongID how an offered item may be imported; a repeated LongID keeps its
    ''' first choice and is never cancelled.
    ''' </summary>
    Public Overridable Sub BeforeAdd(sender As Object, e As Renvetro.Data.OutlineFactoryEventArgs)
        If ImportProfile.ContainsKey(e.LongID) = False Then
            Dim IsSelectedItem, IsUserAdded As Boolean
            ' The item may overwrite only when the current plan's data group with the same GroupID
            ' already holds its ID, and may be added as new when that data type can become user
            ' added.
            If Document.ContentModel.Data.DataGroups.Item(e.GroupID) IsNot Nothing Then
                If Document.ContentModel.Data.DataGroups.Item(e.GroupID).Contains(e.ID) Then
                    IsSelectedItem = True
                End If
            End If

            IsUserAdded = Document.DataItemInfo.DataTypes.Item(e.GroupID).CanBecomeUserAdded
            Dim IChoice As New ImportChoice
            If IsSelectedItem Then IChoice.AllowedChoices.Add(New ImportChoice.AllowedChoice(ImportChoice.ImportChoiceEnum.Overwrite))
            If IsUserAdded Then IChoice.AllowedChoices.Add(New ImportChoice.AllowedChoice(ImportChoice.ImportChoiceEnum.AddAsNew))

            ' Overwrite wins when both are allowed. For example, an item the plan already holds
            ' whose type can become user added is offered both choices and starts on Overwrite.
            If IsSelectedItem Then
                IChoice.Value = ImportChoice.ImportChoiceEnum.Overwrite
            ElseIf IsUserAdded Then
                IChoice.Value = ImportChoice.ImportChoiceEnum.AddAsNew
            End If
            'Should not hit the else because if they add something 
            'not already there this should allow new.
            If IChoice.AllowedChoices.Count > 0 Then
                ImportProfile.Add(e.LongID, IChoice)
            Else
                ' Cancelling keeps the node out of the view, so it can never be selected for
                ' import.
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs in an order that matters: AddDataItems fills ImportedItems while collecting, the merge
    ''' brings the items in, and only then does AddToOutline, which reads ImportedItems, place them.
    ''' It always returns True, so the finish step is cancelled only if an exception escapes.
    ''' </summary>
    Public Function Import() As Boolean
        ' MergeDataItems is both the collection that AddDataItems fills and the document action
        ' that merges it.
        Dim MergeDataItems As New MergeDataItems
        For Each Node As IOutlineNode In DocSelection.NodeSelector.SelectedItems
            AddDataItems(MergeDataItems, Node)
        Next
        Dim List As New List(Of IDocumentAction)
        List.Add(MergeDataItems)
        Dim E As New DocumentLoadEventArgs(Me.Document, Nothing)
        For Each Item As IDocumentAction In List
            Item.Run(E)
        Next
        For Each Node As IOutlineNode In DocSelection.NodeSelector.SelectedItems
            AddToOutline(Document.ContentModel.Data.RelationshipGroups(Document.OutlineId), Node)
        Next
        If E.DelayedInstructions.Count > 0 Then
            For Each Item As IDelayedInstruction In E.DelayedInstructions
                If TypeOf (Item) Is SelectItemInstruction Then
                    _ImportedItemId = DirectCast(Item, SelectItemInstruction).ItemId
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' The view is created first because OpenFile, called here when StartupInfo is set, initializes
    ''' it.
    ''' </summary>
    Public Function GetWizard() As SimpleWizardSteps
        Dim Wizard As New SimpleWizardSteps
        Me.DocSelection = New NodeSelectionView
        ' StartupInfo, when set, must be a file path string. The file-picking step is then left
        ' out and the file opens at once with its result ignored, giving two steps instead of
        ' three.
        If _StartupInfo Is Nothing Then
            Me.SelectFileStep = New SelectFile
            Me.SelectFileStep.OpenFileDialog.DefaultExt = _DefaultExt
            Me.SelectFileStep.OpenFileDialog.Filter = _Filter
            Wizard.Add(Me.SelectFileStep)
        Else
            OpenFile(DirectCast(_StartupInfo, String))
        End If
        Wizard.Add(Me.DocSelection)
        FinishImport = New FinishImport
        Wizard.Add(Me.FinishImport)
        Return Wizard
    End Function

    ''' <summary>
    ''' Any failure opening the file as a packaged plan falls back to the plain plan format. Only a
    ''' DocumentOpeningError from that second attempt is reported, returning Nothing, while other
    ''' exceptions propagate.
    ''' </summary>
    Private Function ConvertPlan(ByVal Filename As String) As Renvetro.Document.IDocument
        Dim NewDocument As Renvetro.Document.IDocument
        Try
            Dim PDP As New Fenbetix.PackagedPlanDocument
            PDP.Open(Filename)
            NewDocument = PDP
        Catch ex As System.Exception
            Dim Pd As New Fenbetix.PlanDocument
            Try
                Pd.Open(Filename)
            Catch ex2 As DocumentOpeningError
                MessageBox.Show("You must select a file containing planning data to continue.")
                Return Nothing
            End Try
            NewDocument = Pd
        End Try
        ' The expert model is set up before Conversion runs and the outlines only after it, so
        ' they are built for the document that Conversion returns through E.Document.
        NewDocument.ContentModel.InitializeExpertModel()

        If Conversion IsNot Nothing Then
            Dim E As New DocumentLoadEventArgs(NewDocument, Nothing, "Import")
            Conversion.Run(E)
            NewDocument = E.Document
        End If
        NewDocument.ContentModel.InitializeOutlines()
        Return NewDocument
    End Function

    ''' <summary>
    ''' Prepares the node's data item, applies its ImportProfile choice, records it in ImportedItems
    ''' and adds it to ListOfData, then does the same for every descendant, parents before children.
    ''' </summary>
    Private Sub AddDataItems(ByVal ListOfData As System.Collections.Generic.ICollection(Of Renvetro.Data.IDataItem), ByVal ContextItem As Renvetro.Data.IOutlineNode)


        Dim DataItemIn, DataitemOut As Renvetro.Data.IDataItem
        DataItemIn = ContextItem.GetDataItem()
        DataitemOut = DataItemIn
        ' A TableItemExcel is rebuilt as a plain TableItem by a serialize and deserialize round
        ' trip that keeps its DataGroup; the rest of this method works on the rebuilt copy.
        If TypeOf (DataItemIn) Is Renvetro.Data.Fenbetix.Excel.TableItemExcel Then
            Dim NewTable As New Renvetro.Data.Fenbetix.TableItem
            NewTable.Deserialize(DataItemIn.Serialize)
            NewTable.DataGroup = DataItemIn.DataGroup
            DataitemOut = NewTable
        End If
        If TypeOf (DataitemOut) Is Renvetro.Data.DataItemQualify Then
            Dim Dq As Renvetro.Data.DataItemQualify = DirectCast(DataitemOut, Renvetro.Data.DataItemQualify)
            If Dq.WasReady Then Dq.WasReady = False
        End If

        If TypeOf (DataitemOut) Is Renvetro.Data.Fenbetix.TableItem Then
            Dim T As Renvetro.Data.Fenbetix.TableItem = DirectCast(DataitemOut, Renvetro.Data.Fenbetix.TableItem)
            'We need to remove all Numberformats on the Table Item.  We
            'will discard these and let the current document figure based
            'on the target values. If these are user added we want to
            'keep these only as values so we do not empact the target.
            If Not T.IsUserAdded Then
                ' All range blocks are cleared first and then saved in a second pass.
                Dim TList As New List(Of RangeItem)
                For Each Table As RangeItem In T.Tableblocks
                    Table.ClearNumberFormats()
                    TList.Add(Table)
                Next
                For Each Table As Tables.RangeItem In TList
                    Table.Save()
                Next
            End If
        End If

        Dim DataItemModifier As New DataItemModifier
        ' Indexing ImportProfile throws if the LongID has no entry; a Value that is neither choice
        ' leaves the item unmodified.
        If ImportProfile(ContextItem.LongID).Value = ImportChoice.ImportChoiceEnum.Overwrite Then
            DataItemModifier.Overwrite(DataitemOut, Document)
        ElseIf ImportProfile(ContextItem.LongID).Value = ImportChoice.ImportChoiceEnum.AddAsNew Then
            DataItemModifier.AddAsNew(DataitemOut, Document)
        End If

        ' The indexer overwrites an earlier entry for the same LongID instead of throwing.
        ImportedItems(ContextItem.LongID) = DataitemOut
        ListOfData.Add(DataitemOut)
        For Each Childnode As Renvetro.Data.IOutlineNode In ContextItem.Nodes
            AddDataItems(ListOfData, Childnode)
        Next
    End Sub

    ''' <summary>
    ''' An imported item that the current outline lacks is placed in it: under the item that holds
    ''' it in the opened file once that item stands in the outline, else at the outline's end. Its
    ''' children follow it.
    ''' </summary>
    Private Sub AddToOutline(ByVal Relations As IRelationNodeCollection, ByVal Node As IOutlineNode)
        Dim Item As IDataItem = ImportedItems(Node.LongID)
        ' An item the outline already holds is not moved, though its children are still visited
        ' below.
        If Relations.SelectSingleNodeByLongID(Item.LongID) Is Nothing Then
            Dim Source As RelationNode = Nothing, Parent As RelationNode = Nothing
            ' Every relationship group of the opened file is searched, and the first match is
            ' kept.
            For Each Group As IRelationNodeCollection In ImportContentModel.Data.RelationshipGroups
                If Source Is Nothing Then Source = Group.SelectSingleNodeByLongID(Node.LongID)
            Next
            If Source IsNot Nothing AndAlso Source.ParentNode IsNot Nothing Then
                Dim ParentId As String = Source.ParentNode.LongID
                ' A parent that was imported too is looked up by its LongID in the current plan;
                ' otherwise its source LongID is used as it stands.
                If ImportedItems.ContainsKey(ParentId) Then ParentId = ImportedItems(ParentId).LongID
                Parent = Relations.SelectSingleNodeByLongID(ParentId)
            End If
            If Parent Is Nothing Then
                Relations.Add(Item.ID, Item.DataGroup.ID)
            Else
                Parent.AppendChild(New RelationNode(Item.ID, Item.DataGroup.ID), False)
            End If
        End If
        ' Parents are placed before their children, so a child of a newly added item finds that
        ' item as its parent.
        For Each Child As IOutlineNode In Node.Nodes
            AddToOutline(Relations, Child)
        Next
    End Sub

    ''' <summary>
    ''' Each imported item as it stands in the current plan, by its LongID in the opened file.
    ''' </summary>
    Private ImportedItems As New Dictionary(Of String, IDataItem)

    ''' <summary>
    ''' Read only when WizardSteps is first built, so it must be set before then.
    ''' </summary>
    Public Property StartupInfo As Object Implements IImportOption.StartupInfo
    Private _ImportedItemId As String
    Public Property ImportedItemId As String Implements IImportOption.ImportedItemId
        Get
            Return _ImportedItemId
        End Get
        Set(value As String)
            _ImportedItemId = value
        End Set
    End Property
End Class
