' Turns a PublishDocument tree into a C1PrintDocument, and it is itself that document, so
' subclasses can preview, print or export the result. Go takes the PublishDocument from its
' arguments and pushes a document-level style section onto a shared stack. BuildDocument then
' walks the node tree depth-first and dispatches each node to a render command chosen by the
' node's type name. All commands share this provider and the section stack. Once the walk ends,
' any table of contents is attached, the document is generated and a final 100% progress event is
' raised.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Windows.Forms
Imports System.Xml
Imports C1.C1Preview
Imports Renvetro.Data
Imports Renvetro.Publish
Imports Renvetro.Publish.TextConverters

Public MustInherit Class C1PublishProvider
    Inherits C1PrintDocument
    Implements IPublishProvider

    ' Fields
    Private _currentSectionRenderArea As RenderArea
    ''' <summary>
    ''' Maps a node's runtime type name to the command that renders it; it is filled lazily by its
    ''' property.
    ''' </summary>
    Private _renderPublishNodeCommands As Dictionary(Of String, RenderPublishNode)
    ''' <summary>
    ''' Stack of sections whose styles are in effect; the render commands and ProcessNodes share
    ''' this one instance.
    ''' </summary>
    Private _publishSectionNodeStack As Stack(Of PublishSectionNode)
    Private _publishTOCSectionNode As PublishTOCSectionNode
    Private _tocSectionRenderArea As RenderArea
    Private _renderTOC As RenderToc

    ' Events
    Public Event BeforeShowDialog As IPublishProvider.BeforeShowDialogEventHandler Implements IPublishProvider.BeforeShowDialog
    Public Event ProgressChanged As IPublishProvider.ProgressChangedEventHandler Implements IPublishProvider.ProgressChanged

    ' Methods
    Public Sub New()
    End Sub

    ''' <summary>
    ''' These are Shared settings on C1PrintDocument, so calling this changes page defaults and
    ''' measurement for every document in the process, not just this one.
    ''' </summary>
    Public Shared Sub SetMeasurementDeviceToScreen()
        C1PrintDocument.UsePrinterForDefaultPageSettings = False
        C1PrintDocument.MeasurementDevice = MeasurementDeviceEnum.Screen
    End Sub

    ''' <summary>
    ''' The pushed entry carries only the document head's styles, so it forms the bottom of the
    ''' style stack beneath any nested sections.
    ''' </summary>
    Private Sub LoadStylesFromPublishDocument()
        If Not Document Is Nothing Then
            Dim publishSectionNode As New PublishSectionNode("Document", "Document Level Section", "SectionItem")
            publishSectionNode.Head.Styles = Document.Head.Styles
            PublishSectionNodeStack.Push(publishSectionNode)
        End If
    End Sub

    ''' <summary>
    ''' Takes the PublishDocument that args hold, if any, and builds this document from it on top
    ''' of the document's own styles.
    ''' </summary>
    Public Overridable Sub Go(ByVal args As Object()) Implements IPublishProvider.Go
        ' Only PublishDocument arguments are used; if several are passed, the last one wins, and
        ' other values are ignored.
        If args IsNot Nothing Then
            For Each arg As Object In args
                If TypeOf arg Is PublishDocument Then Me.Document = CType(arg, PublishDocument)
            Next
        End If
        ' Styles must be on the stack before BuildDocument, because the render commands read the
        ' stack as they work.
        LoadStylesFromPublishDocument()
        BuildDocument()
    End Sub

    Public Overridable Sub BuildDocument()
        ' The total is counted once per build, so each later ProgressNotification can be expressed
        ' as a share of the whole tree.
        If UseProgressNotification AndAlso Not Document Is Nothing Then
            _progressCounter = 0
            _totalCount = Document.Nodes.NumberOfNodesInBranch
        End If
        If Not Document Is Nothing Then
            ProcessNodes(Document.Nodes)
        Else
            ' With no document, the body gets a single text line instead of an empty page.
            Dim rt As New RenderText("PublishDocument is nothing")
            Me.Body.Children.Add(rt)
        End If

        ' The table of contents is added only after every node is processed, so entries gathered
        ' during the walk are all present.
        If Not RenderTOC Is Nothing Then
            Me.TOCSectionRenderArea.Children.Add(RenderTOC)
        End If
        ' Generate lays out the content built above; progress is reported complete only after it
        ' returns.
        Me.Generate()
        ProgressComplete()
    End Sub

    Private Sub ProcessNodes(ByVal publishNodes As PublishNodeCollection)

        ' used to refresh the generate document dialog box.
        If Not _buildingDocumentDialog Is Nothing Then
            _buildingDocumentDialog.Refresh()
        End If

        Dim publishNode As PublishNode
        For Each publishNode In publishNodes
        ' Sections with IncludeSection off are skipped along with all their children, and they
        ' also do not advance the progress counter.
        If TypeOf publishNode Is PublishSectionNode AndAlso _
                Not CType(publishNode, PublishSectionNode).IncludeSection Then
            Continue For
        Else
            If TypeOf publishNode Is PublishSectionNode AndAlso _
            Not CType(publishNode, PublishSectionNode).IncludeSection Then
                Continue For
            End If

            ProgressNotification()
            ' Dispatch uses the exact runtime type name, so a node whose type has no registered
            ' name renders nothing itself, yet its children are still walked.
            Dim nodeName As String = publishNode.GetType.Name
            If RenderPublishNodeCommands.ContainsKey(nodeName) Then
                Dim renderCommand As RenderPublishNode = RenderPublishNodeCommands(nodeName)
                renderCommand.Execute(publishNode)
            End If
            ' Children are processed after their parent renders, so a section's render command
            ' runs before anything inside it.
            If TypeOf publishNode Is IPublishNodeChildren Then
                ProcessNodes(CType(publishNode, IPublishNodeChildren).Nodes)
            End If

            ' The stack is popped only when its top entry has this section's ID, so a section that
            ' pushed nothing leaves outer sections in place.
            If TypeOf publishNode Is PublishSectionNode Then
                If Not PublishSectionNodeStack Is Nothing AndAlso _
                   PublishSectionNodeStack.Count > 0 AndAlso _
                   PublishSectionNodeStack.Peek.ID = publishNode.ID Then
                    PublishSectionNodeStack.Pop()
                End If
            End If
        End If
        Next


    End Sub

    Public Property Document() As PublishDocument Implements IPublishProvider.Document
        Get
            Return _document
        End Get
        Set(ByVal Value As PublishDocument)
            _document = Value
        End Set
    End Property

    Public Property ID() As String Implements IPublishProvider.ID
        Get
            Return _id
        End Get
        Set(ByVal Value As String)
            _id = Value
        End Set
    End Property

    Public Property UseDialog() As Boolean Implements IPublishProvider.UseDialog
        Get
            Return _useDialog
        End Get
        Set(ByVal value As Boolean)
            _useDialog = value
        End Set
    End Property

    Public Property Cancel() As Boolean Implements IPublishProvider.Cancel
        Get
            Return _cancel
        End Get
        Set(ByVal Value As Boolean)
            ' The value is copied to the base C1PrintDocument as well, so the preview library and
            ' this provider see the same cancel state.
            MyBase.Cancel = Value
            _cancel = Value
        End Set
    End Property

    ' Fields
    Private _document As PublishDocument
    Private _id As String
    Private _useDialog As Boolean = False
    Private _cancel As Boolean = False
    Private _progressCounter As Integer
    Private _totalCount As Integer

    ''' <summary>
    ''' Refreshes the progress dialog, if one is set, while the preview library runs long
    ''' operations, so the window keeps repainting.
    ''' </summary>
    Private Sub C1PublishProvider_LongOperation(ByVal sender As Object, ByVal e As C1.C1Preview.LongOperationEventArgs) Handles Me.LongOperation
        If Not _buildingDocumentDialog Is Nothing Then
            _buildingDocumentDialog.Refresh()
        End If
    End Sub

    Public Sub ProgressNotification()
        If UseProgressNotification Then
            ' Any exception from computing progress or from a handler is swallowed, so progress
            ' reporting can never stop a build.
            Try
                _progressCounter += 1
                RaiseEvent ProgressChanged(Me, New ProgressChangedEventArgs(GetProgress(_progressCounter, _totalCount), "Generating publish document..."))
            Catch
            End Try
        End If
    End Sub

    Private Sub ProgressComplete()
        If UseProgressNotification Then
            Try
                RaiseEvent ProgressChanged(Me, New ProgressChangedEventArgs(100, "Publish document finished..."))
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Integer conversion in VB rounds to even: 3 of 12 gives 25, and 1 of 8 gives 12.5, which
    ''' becomes 12; anything above 100 is capped at 100.
    ''' </summary>
    Private Function GetProgress(ByVal currentCount As Integer, ByVal totalCount As Integer) As Integer
        Dim progress As Integer = CType((currentCount / totalCount) * 100, Integer)
        If progress > 100 Then
            progress = 100
        End If
        Return progress
    End Function

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property PublishSectionNodeStack() As Stack(Of PublishSectionNode)
        Get
            If _publishSectionNodeStack Is Nothing Then
                _publishSectionNodeStack = New Stack(Of PublishSectionNode)
            End If
            Return _publishSectionNodeStack
        End Get
        Set(ByVal Value As Stack(Of PublishSectionNode))
            _publishSectionNodeStack = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property RenderPublishNodeCommands() As Dictionary(Of String, RenderPublishNode)
        Get
            ' The commands are created on first read and each gets this provider and the same
            ' section stack, so the stack must exist before the commands render.
            If _renderPublishNodeCommands Is Nothing Then
                _renderPublishNodeCommands = New Dictionary(Of String, RenderPublishNode)
                _renderPublishNodeCommands.Add("PublishTextNode", New RenderPublishTextNode(Me, PublishSectionNodeStack))
                _renderPublishNodeCommands.Add("PublishChartNode", New RenderPublishChartNode(Me, PublishSectionNodeStack))
                _renderPublishNodeCommands.Add("PublishTableNode", New RenderPublishTableNode(Me, PublishSectionNodeStack))
                _renderPublishNodeCommands.Add("PublishOrgChartNode", New RenderPublishOrgChartNode(Me, PublishSectionNodeStack))
                _renderPublishNodeCommands.Add("PublishSectionNode", New RenderPublishSectionNode(Me, PublishSectionNodeStack))
                _renderPublishNodeCommands.Add("PublishTOCSectionNode", New RenderPublishTOCSectionNode(Me, PublishSectionNodeStack))
            End If
            Return _renderPublishNodeCommands
        End Get
        Set(ByVal Value As Dictionary(Of String, RenderPublishNode))
            _renderPublishNodeCommands = Value
        End Set
    End Property

    ''' <summary>
    ''' Events can be raised only inside the class that declares them, so derived providers call
    ''' this to report progress.
    ''' </summary>
    Public Sub OnProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        RaiseEvent ProgressChanged(sender, e)
    End Sub

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property CurrentSectionRenderArea() As RenderArea
        Get
            ' On first read a new area is appended to Body, so where it sits relative to the TOC
            ' area depends on which property is read first.
            If _currentSectionRenderArea Is Nothing Then
                _currentSectionRenderArea = New RenderArea
                Me.Body.Children.Add(_currentSectionRenderArea)
            End If
            Return _currentSectionRenderArea
        End Get
        Set(ByVal Value As RenderArea)
            _currentSectionRenderArea = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property TOCSectionRenderArea() As RenderArea
        Get
            ' The TOC area is appended to Body on first read, just like the current section area.
            If _tocSectionRenderArea Is Nothing Then
                _tocSectionRenderArea = New RenderArea
                Me.Body.Children.Add(_tocSectionRenderArea)
            End If
            Return _tocSectionRenderArea
        End Get
        Set(ByVal Value As RenderArea)
            _tocSectionRenderArea = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property RenderTOC() As RenderToc
        Get
            Return _renderTOC
        End Get
        Set(ByVal value As RenderToc)
            _renderTOC = value
        End Set
    End Property

    Private _useProgressNotification As Boolean = False
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property UseProgressNotification() As Boolean
        Get
            Return _useProgressNotification
        End Get
        Set(ByVal value As Boolean)
            _useProgressNotification = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property PublishTOCSectionNode() As PublishTOCSectionNode
        Get
            Return _publishTOCSectionNode
        End Get
        Set(ByVal value As PublishTOCSectionNode)
            _publishTOCSectionNode = value
        End Set
    End Property

    Private _buildingDocumentDialog As BuildingDocumentDialog
    Private _watermarkFooter As String = Nothing
    Public Property WatermarkFooter() As String Implements IPublishProvider.WatermarkFooter
        Get
            Return _watermarkFooter
        End Get
        Set(ByVal value As String)
            _watermarkFooter = value
        End Set
    End Property

    ''' <summary>
    ''' Reads always return Nothing, and assigned values are discarded.
    ''' </summary>
    Public Property LastNodeRendered() As PublishNode Implements IPublishProvider.LastNodeRendered
        Get
            Return Nothing
        End Get
        Set(ByVal Value As PublishNode)
            ' do nothing
        End Set
    End Property
End Class
