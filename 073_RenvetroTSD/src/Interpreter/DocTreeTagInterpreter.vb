' Builds a tree of document nodes from the tag list of a DocTagInterpreter and then reshapes it
' for output. Interpret runs the tag interpreter first if needed and visits each tag to form the
' tree. It then lifts nested list items, runs the NonNestedTagResolveStrategy check and wraps
' aligned images in tables. Next it lifts td and tr nodes that sit under the wrong parent, and
' finally styles every node in pre-order from the base style. Each reshaping step edits the shared
' tree under _Root and restarts its pre-order walk after a move, because the running enumerator no
' longer matches the changed tree.
Imports Renvetro.TSD.Interfaces
Imports Renvetro.TSD.Visitor
Imports Renvetro.TSD.Common
Imports Renvetro.TSD.Entity.DocStateEntity
Imports Renvetro.TSD.Strategy

Namespace Interpreter


    Public Class DocTreeTagInterpreter
        Implements IInterpreter

        Dim _HasInterpreted As Boolean
        ''' <summary>
        ''' Nothing until Interpret has run; afterwards the top of the formed tree.
        ''' </summary>
        Dim _Root As Entity.DocTreeTagEntity.DocTreeTag
        Dim _DocTagInterpreter As DocTagInterpreter
        ''' <summary>
        ''' Base style passed to both the tree-forming and the tree-styling visitors.
        ''' </summary>
        Dim _baseStyle As Entity.DocStyleEntity.DocStyle

        Sub New(ByVal docTagInterpreter As DocTagInterpreter, ByVal baseStyle As Entity.DocStyleEntity.DocStyle)
            _DocTagInterpreter = docTagInterpreter
            _baseStyle = baseStyle
        End Sub

        ReadOnly Property Root() As Entity.DocTreeTagEntity.DocTreeTag
            Get
                Return _Root
            End Get
        End Property

        ReadOnly Property HasInterpreted() As Boolean Implements Interfaces.IInterpreter.HasInterpreted
            Get
                Return _HasInterpreted
            End Get
        End Property


        Function Interpret() As Boolean Implements Interfaces.IInterpreter.Interpret
            ' Lets Interpret be called without running the tag interpreter first; the tag list is
            ' built here on demand.
            If Not _DocTagInterpreter.HasInterpreted Then
                _DocTagInterpreter.Interpret()
            End If
            _HasInterpreted = True
            Dim treeTagFormationVistor As New TagToTreeTagFormationVisitor(_baseStyle)
            Dim treeTagStyleFormationVisitor As New TreeTagStyleFormationVisitor(_baseStyle)

            ' Tags are visited in list order; an exception raised for one tag is discarded and the
            ' rest are still visited.
            For Each docTag As Entity.DocTagEntity.DocTag In _DocTagInterpreter.DocTags
                Try
                    docTag.Accept(treeTagFormationVistor)
                Catch ex As Exception

                End Try
            Next

            _Root = treeTagFormationVistor.Root

            ReFactorToMarkupLists(_Root)

            MorphByTagResolveRules(_Root)

            ReFactorToFitImages(_Root)

            ' The td pass runs before the tr pass, so cells are lifted under their rows before
            ' rows are checked against their tables.
            ReFactoryInvalidTableTags(_Root, "td", "tr")
            ReFactoryInvalidTableTags(_Root, "tr", "table")
            ' Styling runs last, over the final shape of the tree, so moved and newly created
            ' table nodes are styled where they now sit.
            Dim PreOrderEnumerator As New Renvetro.TSD.Entity.DocComponentEntity.DocComponentEnumerator.PreOrderEnumerator(_Root)
            While PreOrderEnumerator.MoveNext
                Try
                    PreOrderEnumerator.Current.Accept(treeTagStyleFormationVisitor)
                Catch ex As Exception

                End Try

            End While

            Return True
        End Function

        ''' <summary>
        ''' Moves any table node named tagName whose parent is not named destinationParent up one
        ''' level, into the grandparent just before its old parent. Repeated passes keep lifting it
        ''' until the parent matches or the parent has no parent. Example: a td under a p under a tr
        ''' moves into the tr ahead of the p; on the next pass its parent is tr, so it stays.
        ''' </summary>
        Private Sub ReFactoryInvalidTableTags(ByVal root As Renvetro.TSD.Entity.DocTreeTagEntity.DocTreeTag, ByVal tagName As String, ByVal destinationParent As String)
            Dim PreOrderEnumerator As New Renvetro.TSD.Entity.DocComponentEntity.DocComponentEnumerator.PreOrderEnumerator(root)
            While PreOrderEnumerator.MoveNext
                If TypeOf PreOrderEnumerator.Current Is Renvetro.TSD.Entity.DocTreeTagEntity.TableDocTreeTag Then
                    With CType(PreOrderEnumerator.Current, Renvetro.TSD.Entity.DocTreeTagEntity.TableDocTreeTag)
                        Select Case .Name
                            Case tagName
                                If CType(.Parent, Renvetro.TSD.Entity.DocTreeTagEntity.DocTreeTag).Name <> destinationParent Then
                                    If .Parent.Parent IsNot Nothing Then
                                        Dim parentOfParentIndex As Integer = .Parent.Parent.Children.IndexOf(.Parent)
                                        .Parent.Parent.Children.Insert(parentOfParentIndex, PreOrderEnumerator.Current)
                                        .Parent.Children.Remove(PreOrderEnumerator.Current)
                                        .Parent = .Parent.Parent
                                        ' The tree changed under the enumerator, so the walk
                                        ' restarts from the root; nodes already in place are
                                        ' passed over again without change.
                                        PreOrderEnumerator = New Renvetro.TSD.Entity.DocComponentEntity.DocComponentEnumerator.PreOrderEnumerator(root)
                                    End If
                                End If
                        End Select


                    End With
                End If
            End While

        End Sub

        ''' <summary>
        ''' Looks at nodes whose opening tag carries a NonNestedTagResolveStrategy; a node that
        ''' passes the check is detached from its current parent and appended to parentNode, and the
        ''' walk restarts from the root.
        ''' </summary>
        Private Sub MorphByTagResolveRules(ByVal root As Entity.DocTreeTagEntity.DocTreeTag)
            Dim invalidNodeList As New List(Of Entity.DocTreeTagEntity.DocTreeTag)
            Dim PreOrderEnumerator As New Renvetro.TSD.Entity.DocComponentEntity.DocComponentEnumerator.PreOrderEnumerator(root)
            Dim currentNode As Entity.DocTreeTagEntity.DocTreeTag
            While PreOrderEnumerator.MoveNext
                currentNode = (CType(PreOrderEnumerator.Current, Entity.DocTreeTagEntity.DocTreeTag))

                If TypeOf currentNode.PreDocTag.TagResolveStrategy Is NonNestedTagResolveStrategy Then
                    Dim parentNode As Entity.DocTreeTagEntity.DocTreeTag = CType(currentNode.Parent, Entity.DocTreeTagEntity.DocTreeTag)
                    Dim parentNodeIndex As Integer = 0
                    If Not parentNode Is Nothing And parentNode IsNot currentNode.Parent Then
                        If currentNode.Parent IsNot Nothing Then
                            parentNodeIndex = FindNestableParentPathIndex(currentNode, parentNode)
                        End If
                        currentNode.Parent.Children.Remove(currentNode)
                        currentNode.Parent = parentNode
                        parentNode.Children.Add(currentNode)
                        PreOrderEnumerator = New Renvetro.TSD.Entity.DocComponentEntity.DocComponentEnumerator.PreOrderEnumerator(root)
                    End If
                End If
            End While
        End Sub

        ''' <summary>
        ''' Climbs from leaf toward parent and returns the index, within parent's children, of the
        ''' child on that path. parent must be leaf or one of its ancestors, and leaf itself gives
        ''' 0. Example: if parent's children are [a, b] and leaf sits under b, the result is 1.
        ''' </summary>
        Private Function FindNestableParentPathIndex(ByVal leaf As Entity.DocTreeTagEntity.DocTreeTag, ByVal parent As Entity.DocTreeTagEntity.DocTreeTag) As Integer
            Dim tmpLeaf As Entity.DocTreeTagEntity.DocTreeTag = leaf
            Dim pathIndex As Integer = 0
            While Not tmpLeaf Is parent
                pathIndex = tmpLeaf.Parent.Children.IndexOf(tmpLeaf)
                tmpLeaf = CType(tmpLeaf.Parent, Entity.DocTreeTagEntity.DocTreeTag)
            End While
            Return pathIndex
        End Function

        ''' <summary>
        ''' Climbs from the node's parent to the first ancestor whose opening tag uses
        ''' NestedTagResolveStrategy, or to a NonNestedTagResolveStrategy ancestor whose
        ''' AllowedNestedChildren lists the node's name. Returns Nothing if the climb passes the top
        ''' of the tree. The node must have a parent, because the first check reads it directly.
        ''' </summary>
        Private Function FindNestableParent(ByVal currentNode As Renvetro.TSD.Entity.DocTreeTagEntity.DocTreeTag) As Renvetro.TSD.Entity.DocTreeTagEntity.DocTreeTag
            Dim parentNode As Entity.DocTreeTagEntity.DocTreeTag = CType(currentNode.Parent, Renvetro.TSD.Entity.DocTreeTagEntity.DocTreeTag)
            Dim nestingTagStrategyFound As Boolean = False
            Dim allowedNestedChildren As System.Collections.Generic.List(Of String)
            If Not TypeOf parentNode.PreDocTag.TagResolveStrategy Is NestedTagResolveStrategy Then
                nestingTagStrategyFound = True
            End If

            While Not TypeOf parentNode.PreDocTag.TagResolveStrategy Is NestedTagResolveStrategy
                If TypeOf parentNode.PreDocTag.TagResolveStrategy Is NonNestedTagResolveStrategy Then
                    allowedNestedChildren = CType(parentNode.PreDocTag.TagResolveStrategy, NonNestedTagResolveStrategy).AllowedNestedChildren
                    ' The lookup uses the lower-cased name, so the allowed list needs lower-case
                    ' entries to match.
                    If allowedNestedChildren.IndexOf(currentNode.Name.ToLower) > -1 Then
                        Exit While
                    End If
                End If
                parentNode = CType(parentNode.Parent, Entity.DocTreeTagEntity.DocTreeTag)
                If parentNode Is Nothing Then
                    Exit While
                End If
            End While

            Return parentNode
        End Function

        ''' <summary>
        ''' Moves a list item whose parent is also a list item so that it becomes the next sibling
        ''' of that parent. Example: an item nested inside item X ends up right after X under X's
        ''' parent. It is called with _Root, so the restart at parentTag walks the same tree as the
        ''' first walk.
        ''' </summary>
        Private Sub ReFactorToMarkupLists(ByVal parentTag As Entity.DocTreeTagEntity.DocTreeTag)
            Dim PreOrderEnumerator As New Renvetro.TSD.Entity.DocComponentEntity.DocComponentEnumerator.PreOrderEnumerator(Root)
            Dim currentNode As Entity.DocTreeTagEntity.DocTreeTag

            While PreOrderEnumerator.MoveNext
                currentNode = (CType(PreOrderEnumerator.Current, Entity.DocTreeTagEntity.DocTreeTag))
                If TypeOf currentNode Is Renvetro.TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity.ItemListDocTreeTag Then
                    If TypeOf currentNode.Parent Is Entity.DocTreeTagEntity.ListDocTreeTagEntity.ItemListDocTreeTag Then
                        ' Insertion happens before removal, while currentNode.Parent still names
                        ' the old parent needed to find the position.
                        currentNode.Parent.Parent.Children.Insert(currentNode.Parent.Parent.Children.IndexOf(currentNode.Parent) + 1, currentNode)
                        currentNode.Parent.Children.Remove(currentNode)
                        currentNode.Parent = currentNode.Parent.Parent
                        PreOrderEnumerator = New Renvetro.TSD.Entity.DocComponentEntity.DocComponentEnumerator.PreOrderEnumerator(parentTag)
                    End If
                End If
            End While
        End Sub

        ''' <summary>
        ''' Works bottom-up, handling children first by recursion and then the images directly under
        ''' parentTag. Each image whose horizontal alignment is set is wrapped in a one-row,
        ''' two-cell table. The image goes in one cell, and the siblings that follow it, up to the
        ''' next image, go in the other.
        ''' </summary>
        Private Sub ReFactorToFitImages(ByVal parentTag As Entity.DocTreeTagEntity.DocTreeTag)

            For Each child As Entity.DocComponentEntity.DocComponent In parentTag.Children
                ReFactorToFitImages(CType(child, Entity.DocTreeTagEntity.DocTreeTag))
            Next

            ' Images are collected into their own list first, so parentTag.Children can be changed
            ' in the loop below without disturbing this iteration.
            Dim imageNodeItems As New List(Of Entity.DocTreeTagEntity.ImageDocTreeTag)

            For Each child As Entity.DocTreeTagEntity.DocTreeTag In parentTag.Children
                If TypeOf child Is Renvetro.TSD.Entity.DocTreeTagEntity.ImageDocTreeTag Then
                    imageNodeItems.Add(CType(child, Entity.DocTreeTagEntity.ImageDocTreeTag))
                End If
            Next

            Dim removeList As New List(Of Entity.DocTreeTagEntity.DocTreeTag)
            Dim found As Boolean = False
            For Each imageNode In imageNodeItems
                ' if aligned on sides, create table structure
                If imageNode.Style.HorizontalAlign.Value <> Web.UI.WebControls.HorizontalAlign.NotSet Then
                    Dim tableNode As Entity.DocTreeTagEntity.TableDocTreeTag = CreateTableDocTreeTag("table")
                    Dim colTableNode1, colTableNode2, rowTableNode As Entity.DocTreeTagEntity.TableDocTreeTag
                    rowTableNode = CreateTableDocTreeTag("tr")
                    colTableNode1 = CreateTableDocTreeTag("td")
                    colTableNode2 = CreateTableDocTreeTag("td")

                    tableNode.Children.Add(rowTableNode)
                    rowTableNode.Parent = tableNode

                    colTableNode2.Children.Add(imageNode)
                    ' The image cell takes the image's width and height, both as style values and,
                    ' further down, as width and height attributes on its opening tag.
                    colTableNode2.Style.Width.Value = imageNode.Style.Width.Value
                    colTableNode2.Style.Height.Value = imageNode.Style.Height.Value

                    imageNode.Parent = colTableNode2
                    removeList.Add(imageNode)
                    Dim triggerIndex As Integer = -1
                    Select Case imageNode.Style.HorizontalAlign.Value
                        ' Right alignment puts the content cell first and the image cell second;
                        ' left alignment reverses this, and any other set alignment uses the same
                        ' order as right.
                        Case Web.UI.WebControls.HorizontalAlign.Right
                            rowTableNode.Children.Add(colTableNode1)
                            colTableNode1.Parent = rowTableNode
                            rowTableNode.Children.Add(colTableNode2)
                            colTableNode2.Parent = rowTableNode
                            ' find next image not in same table
                            triggerIndex = parentTag.Children.IndexOf(imageNode) + 1
                        Case Web.UI.WebControls.HorizontalAlign.Left
                            rowTableNode.Children.Add(colTableNode2)
                            colTableNode1.Parent = rowTableNode
                            rowTableNode.Children.Add(colTableNode1)
                            colTableNode2.Parent = rowTableNode
                            triggerIndex = parentTag.Children.IndexOf(imageNode) + 1
                        Case Else ' center
                            rowTableNode.Children.Add(colTableNode1)
                            colTableNode1.Parent = rowTableNode
                            rowTableNode.Children.Add(colTableNode2)
                            colTableNode2.Parent = rowTableNode
                            triggerIndex = parentTag.Children.IndexOf(imageNode) + 1
                    End Select


                    colTableNode2.PreDocTag.DocStates.Add(New Renvetro.TSD.Entity.DocStateEntity.AttributeState("width=" & imageNode.Style.Width.Value.ToString))
                    colTableNode2.PreDocTag.DocStates.Add(New Renvetro.TSD.Entity.DocStateEntity.AttributeState("height=" & imageNode.Style.Height.Value.ToString))

                    ' move content
                    For Each item As Entity.DocTreeTagEntity.DocTreeTag In parentTag.Children.GetRange(triggerIndex, parentTag.Children.Count - triggerIndex)
                        If TypeOf item Is Entity.DocTreeTagEntity.ImageDocTreeTag Then
                            Exit For
                        End If
                        colTableNode1.Children.Add(item)
                        item.Parent = colTableNode1
                        removeList.Add(item)
                    Next

                    For Each item In removeList
                        parentTag.Children.Remove(item)
                    Next

                    ' The table is inserted at the image's former position.
                    parentTag.Children.Insert(triggerIndex - 1, tableNode)
                    tableNode.Parent = parentTag
                End If
            Next

        End Sub

        ''' <summary>
        ''' Makes an empty table node whose opening and closing tags are each built from three
        ''' states, so it renders as a matching pair of name tags.
        ''' </summary>
        Private Function CreateTableDocTreeTag(ByVal name As String) As Entity.DocTreeTagEntity.TableDocTreeTag
            Dim colTableNode1 As New Entity.DocTreeTagEntity.TableDocTreeTag()
            colTableNode1.PreDocTag.DocStates.Add(New OpenTagState("<"))
            colTableNode1.PreDocTag.DocStates.Add(New TagNameState(name))
            colTableNode1.PreDocTag.DocStates.Add(New CloseTagState(">"))
            colTableNode1.PostDocTag.DocStates.Add(New StartCloseTagState("</"))
            colTableNode1.PostDocTag.DocStates.Add(New TagNameState(name))
            colTableNode1.PostDocTag.DocStates.Add(New CloseTagState(">"))
            Return colTableNode1
        End Function


    End Class


End Namespace
