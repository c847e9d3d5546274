' Builds a PublishDocument while an outline is traversed. Each visit counts toward progress, picks
' a factory by the data item's type name and creates a publish node. The node goes either at the
' document root or under the publish node already built for its outline parent, so parents must be
' visited before their children. A stack of open section nodes tracks the current section. Pushing
' a section, popping back to its parent, or replacing the factories reapplies section properties
' to each factory. Errors are swallowed, so an item that fails yields no node and the traversal
' goes on.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Imports Renvetro.Data

Public Class PublishDocumentVisitor : Implements IPublishVisitor

    Private _document As PublishDocument
    Private _id As String = "PublishDocument"
    ''' <summary>
    ''' Factories are keyed by the type name of a data item, for example "SectionItem".
    ''' </summary>
    Private _publishNodeFactories As PublishNodeFactoryCollection = New PublishNodeFactoryCollection
    ''' <summary>
    ''' Together with _visitorCounter, this gives the progress percentage; the caller must set it
    ''' before visiting.
    ''' </summary>
    Private _visitorTotalCount As Integer = 0
    Private _visitorCounter As Integer = 0
    ''' <summary>
    ''' Defaults to True, so 2nd-year views are requested unless the caller turns them off.
    ''' </summary>
    Private _allow2ndyear As Boolean = True

    ''' <summary>
    ''' Starts a new document and copies every default document style into its head.
    ''' </summary>
    Public Sub New()
        _document = New PublishDocument
        For Each style As Styles.StyleItem In Styles.StyleCollection.CreateDefaultDocumentStyles
            _document.Head.Styles.Add(style)
        Next
    End Sub

    ''' <summary>
    ''' Uses the supplied document as it is, without adding default styles.
    ''' </summary>
    Public Sub New(ByVal document As PublishDocument)
        Me._document = document
    End Sub

    Public Event ProgressChanged As IVisitor.ProgressChangedEventHandler Implements IVisitor.ProgressChanged
    Public Event VisitorNavigate As IVisitor.VisitorNavigateEventHandler Implements IVisitor.VisitorNavigate

    ''' <summary>
    ''' Open sections, innermost on top; CurrentPublishSectionNode reads the top of this stack.
    ''' </summary>
    Private _publishSectionNodes As New Stack(Of PublishSectionNode)
    Public Property Document() As PublishDocument
        Get
            Return _document
        End Get
        Set(ByVal Value As PublishDocument)
            _document = Value
        End Set
    End Property
        
    Public Sub Visit(ByVal item As IDataItem) Implements IVisitor.Visit
        ' The created node has already been added at the document root, so the returned value is
        ' not needed here.
        Dim publishNode As PublishNode = VisitSub(item)
    End Sub

    ''' <summary>
    ''' Pops only when the top section has the same ID as the outline node being closed, so closing
    ''' a non-section node leaves the stack alone. The factories are then reapplied to the parent
    ''' section now on top. Peek on an empty stack throws, and the empty Catch turns that into no
    ''' action.
    ''' </summary>
    Public Sub PopSection(node As IOutlineNode) Implements IVisitor.PopSection
        Try
            If _publishSectionNodes IsNot Nothing AndAlso _publishSectionNodes.Peek.ID = node.ID Then
                _publishSectionNodes.Pop()
                Dim parentPublishSectionNode As PublishSectionNode
                If _publishSectionNodes.Count > 0 Then
                    parentPublishSectionNode = _publishSectionNodes.Peek
                    If PublishNodeFactories IsNot Nothing AndAlso parentPublishSectionNode IsNot Nothing Then
                        For Each factory As PublishNodeFactory In PublishNodeFactories
                            factory.ApplySectionProperties(parentPublishSectionNode)
                        Next
                    End If
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reports progress, then looks up a factory by the runtime type name of the item. An unknown
    ''' type returns Nothing and adds nothing. A known type adds its node at the document root,
    ''' never under a parent. If an exception occurs after the Add, the node stays in the document
    ''' but Nothing is returned.
    ''' </summary>
    Private Function VisitSub(ByVal item As IDataItem) As PublishNode
        Try
            ProgressNotification()
            Dim typeString As String = item.GetType.Name
            If PublishNodeFactories.Contains(typeString) Then
                Dim factory As IPublishNodeFactory = PublishNodeFactories(typeString)
                Dim publishNode As PublishNode
                publishNode = factory.CreatePublishNode(item)
                Document.Nodes.Add(publishNode)
                
                ' The placeholder "My Plan Title" in the centre header text is replaced only when
                ' the document has a non-empty title. For example, title "Budget" turns "My Plan
                ' Title - Draft" into "Budget - Draft". The match is case-sensitive.
                If Not Document.Title Is Nothing AndAlso Document.Title <> "" Then
                    If TypeOf publishNode Is PublishSectionNode Then
                        Dim sectionPublishNode As PublishSectionNode = CType(publishNode, PublishSectionNode)
                        sectionPublishNode.DocumentTitle = Document.Title
                        sectionPublishNode.Head.Header.TextCenter = _
                            Replace(sectionPublishNode.Head.Header.TextCenter, "My Plan Title", Document.Title)
                    End If
                End If

                Return publishNode
            Else
                Return Nothing
            End If
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Increments before computing, so the first visit reports 1 of the total. Any failure,
    ''' including one from GetProgress, drops that event silently.
    ''' </summary>
    Private Sub ProgressNotification()
        Try
            VisitorCounter = VisitorCounter + 1
            Dim args As New ProgressChangedEventArgs(GetProgress(VisitorCounter, VisitorTotalCount), "Generating PublishXML...")
            RaiseEvent ProgressChanged(Me, args)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Example: 3 of 8 gives 37.5, which CInt rounds to even, 38. A counter above the total is
    ''' clamped to 100. A total of zero gives infinity or NaN, CInt throws, and the caller drops the
    ''' event.
    ''' </summary>
    Private Function GetProgress(ByVal currentCount As Integer, ByVal totalCount As Integer) As Integer
        Dim progress As Integer = CInt(currentCount / totalCount * 100)
        If progress > 100 Then
            progress = 100
        End If
        Return progress
    End Function

    Public Sub Visit(ByVal node As IOutlineNode) Implements IVisitor.Visit
        Try
            ' Section data items are told to hide their edit state before the section's content is
            ' published.
            If TypeOf node Is OutlineNode Then
                Dim outlineNode As OutlineNode = CType(node, OutlineNode)
                If outlineNode.CachedDataItem IsNot Nothing AndAlso TypeOf (outlineNode.CachedDataItem) Is Renvetro.Data.Sections.SectionItem Then
                    Dim section As Renvetro.Data.Sections.SectionItem = CType(outlineNode.CachedDataItem, Renvetro.Data.Sections.SectionItem)
                    section.OnUpdateDataItem(Me, New UpdateDataItemEventArgs(outlineNode.CachedDataItem, UpdateDataItemAction.HideEdit))
                End If
            End If
        Catch
        End Try

        Try
            Dim parentNode As IOutlineNode = node.Parent
            Dim publishNode As PublishNode
            ' Or evaluates both sides. A root outline node, or any node visited while no section
            ' is open, goes through VisitSub to the document root.
            If parentNode Is Nothing Or CurrentPublishSectionNode Is Nothing Then
                publishNode = VisitSub(node.GetDataItem)
                ' If VisitSub returned Nothing, this assignment throws, the outer Catch ends the
                ' visit, and no section is pushed.
                publishNode.RefItem = node
                If TypeOf publishNode Is PublishSectionNode Then
                    Me.CurrentPublishSectionNode = CType(publishNode, PublishSectionNode)
                End If
            Else
                ' This branch bypasses VisitSub, so it must count progress itself.
                ProgressNotification()
                Try
                    ' The parent is found by reference identity on RefItem, so the parent outline
                    ' node must already have been visited. If no parent node is found, or the
                    ' parent has no child collection, the Add below throws and this node is
                    ' dropped.
                    Dim parentPublishNode As PublishNode = Document.Nodes.SelectNode(parentNode)
                    ' Uses the declared DataItemType, not the runtime type of the item as VisitSub
                    ' does.
                    Dim typeString As String = node.DataItemType.Name
                    If PublishNodeFactories.Contains(typeString) Then
                        Dim factory As IPublishNodeFactory = PublishNodeFactories(typeString)
                        ' A data item that is not a PlanItem makes this cast throw, and the inner
                        ' Catch skips the node.
                        Dim dataItem As PlanItem = CType(node.GetDataItem, PlanItem)
                        If dataItem IsNot Nothing Then
                            ' Writes the outline title onto the data item itself, so the factory
                            ' builds the node with the outline's title.
                            dataItem.Title = node.Title
                            publishNode = factory.CreatePublishNode(dataItem)
                            If TypeOf publishNode Is PublishSectionNode AndAlso Not Document.Title Is Nothing AndAlso Document.Title <> "" Then
                                Dim sectionPublishNode As PublishSectionNode = CType(publishNode, PublishSectionNode)
                                sectionPublishNode.DocumentTitle = Document.Title
                                sectionPublishNode.Head.Header.TextCenter = _
                                    Replace(sectionPublishNode.Head.Header.TextCenter, "My Plan Title", Document.Title)
                            End If
                            publishNode.RefItem = node
                            CType(parentPublishNode, IPublishNodeChildren).Nodes.Add(publishNode)

                            'section view of the node 
                            If CurrentPublishSectionNode IsNot Nothing AndAlso TypeOf (publishNode) Is IAlternateViewPublishNode = True Then
                                ' Allow2ndYear gates only the 2nd-year view; the actual and
                                ' variance views are still requested. Each view is added after the
                                ' primary node, in this order.
                                If Allow2ndYear Then
                                    Dim publishNode2ndYear As PublishNode = CType(factory, IPublishNodeAlternateViewFactory).CreatePublishNode2ndYear(dataItem, CurrentPublishSectionNode)
                                    If Not publishNode2ndYear Is Nothing Then
                                        publishNode2ndYear.RefItem = node
                                        CType(parentPublishNode, IPublishNodeChildren).Nodes.Add(publishNode2ndYear)
                                    End If
                                End If
                                Dim publishNodeActual As PublishNode = CType(factory, IPublishNodeAlternateViewFactory).CreatePublishNodeActual(dataItem, CurrentPublishSectionNode)
                                If Not publishNodeActual Is Nothing Then
                                    publishNodeActual.RefItem = node
                                    CType(parentPublishNode, IPublishNodeChildren).Nodes.Add(publishNodeActual)
                                End If
                                Dim publishNodeVariance As PublishNode = CType(factory, IPublishNodeAlternateViewFactory).CreatePublishNodeVariance(dataItem, CurrentPublishSectionNode)
                                If Not publishNodeVariance Is Nothing Then
                                    publishNodeVariance.RefItem = node
                                    CType(parentPublishNode, IPublishNodeChildren).Nodes.Add(publishNodeVariance)
                                End If
                            End If
                            Try
                                ' Nodes whose direct outline parent holds a SectionItem are marked
                                ' as chapters.
                                If Not node.Parent Is Nothing AndAlso node.Parent.DataItemType.Name = "SectionItem" Then
                                    publishNode.IsChapter = True
                                End If
                            Catch
                            End Try
                            publishNode.PageBreak = dataItem.PageBreak

                            'keep track of current section
                            If TypeOf (publishNode) Is PublishSectionNode Then
                                Me.CurrentPublishSectionNode = CType(publishNode, PublishSectionNode)
                            End If

                        End If
                    End If
                Catch ex As Exception

                End Try
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Assigning new factories reapplies the current section's properties to each of them. With
    ''' Nothing, every later lookup throws and is swallowed, so no nodes are created.
    ''' </summary>
    Public Property PublishNodeFactories() As PublishNodeFactoryCollection
        Get
            Return _publishNodeFactories
        End Get
        Set(ByVal Value As PublishNodeFactoryCollection)
            _publishNodeFactories = Value
            If Not CurrentPublishSectionNode Is Nothing AndAlso _publishNodeFactories IsNot Nothing Then
                For Each factory As PublishNodeFactory In PublishNodeFactories
                    factory.ApplySectionProperties(CurrentPublishSectionNode)
                Next
            End If
        End Set
    End Property
    Public Property VisitorCounter() As Integer Implements IVisitor.VisitorCounter
        Get
            Return _visitorCounter
        End Get
        Set(ByVal Value As Integer)
            _visitorCounter = Value
        End Set
    End Property
    Public Property VisitorTotalCount() As Integer Implements IVisitor.VisitorTotalCount
        Get
            Return _visitorTotalCount
        End Get
        Set(ByVal Value As Integer)
            _visitorTotalCount = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter pushes rather than replaces, so each assignment adds a stack level that only
    ''' PopSection removes. Assigning Nothing pushes an entry that makes the getter return Nothing.
    ''' </summary>
    Private Property CurrentPublishSectionNode() As PublishSectionNode Implements IPublishVisitor.CurrentPublishSectionNode
        Get
            If _publishSectionNodes IsNot Nothing AndAlso _publishSectionNodes.Count > 0 Then
                Return _publishSectionNodes.Peek
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As PublishSectionNode)
            If _publishSectionNodes Is Nothing Then
                _publishSectionNodes = New Stack(Of PublishSectionNode)
            End If
            _publishSectionNodes.Push(value)
            If PublishNodeFactories IsNot Nothing AndAlso value IsNot Nothing Then
                For Each factory As PublishNodeFactory In PublishNodeFactories
                    factory.ApplySectionProperties(value)
                Next
            End If
        End Set
    End Property
    Public Property Allow2ndYear() As Boolean
        Get
            Return _allow2ndyear
        End Get
        Set(ByVal Value As Boolean)
            _allow2ndyear = Value
        End Set
    End Property
End Class
