' Renders a TreeChartModel's nodes as boxed titles joined by connector lines onto a Graphics
' surface. Paint measures a sample two-line string to fix the default box size. It then runs a
' prepass that measures every node, sums widths per tree depth into NodeLevelInfo rows, sizes the
' chart and chooses between a row-per-depth horizontal layout and an indented one-box-per-row
' vertical layout. DrawNodesSub then walks the tree depth-first, placing (in horizontal mode) and
' drawing each node before its children, so connector lines can read the parent's finished
' location. The per-depth rows, the orientation flag and the chart size are instance state rebuilt
' on each Paint, and ChartSize reflects the latest call.
Imports System.Drawing.Drawing2D
Public Class TreeChartImageFactory
    ''' <summary>
    ''' Leaves Width at 0; with the default spacing and margin the vertical threshold in
    ''' CalculateTreeChartWidths is then 0 − 20 − 40 = −60, so every paint takes the vertical
    ''' layout.
    ''' </summary>
    Sub New(ByVal model As TreeChartModel, ByVal backColor As Color)
        Me.Model = model
        Me.BackColor = backColor
        Me.Font = New System.Drawing.Font("Arial", 10)
    End Sub
    Sub New(ByVal model As TreeChartModel, ByVal backColor As Color, _
           ByVal width As Integer, ByVal height As Integer, _
           ByVal font As System.Drawing.Font)
        Me.Model = model
        Me.BackColor = backColor
        Me.Font = font
        Me.Width = width
        Me.Height = height
    End Sub

    Private _model As TreeChartModel
    Public Property Model() As TreeChartModel
        Get
            Return _model
        End Get
        Set(ByVal value As TreeChartModel)
            _model = value
        End Set
    End Property

    ''' <summary>
    ''' VerticalOrientation forces the indented layout; when False the prepass picks the layout from
    ''' the available Width.
    ''' </summary>
    Public Sub Paint(ByVal graphics As System.Drawing.Graphics, Optional ByVal VerticalOrientation As Boolean = False)
        graphics.Clear(Me.BackColor)

        ' Node locations are initialised through the collection before the prepass writes sizes
        ' and coordinates into them.
        Me.Model.Nodes.InitLocationData()
        ' If horizontal drawing reports a failure, the whole chart is cleared and repainted in
        ' forced vertical mode; in that mode DrawNodesSub never returns False, so the retry
        ' happens at most once.
        Try
            Dim ts As New SizeF(0, 0)
            ' The default box fits a two-line sample plus 10 in each dimension; it must be set
            ' before PrepassRoutines, which uses _defaultBoxWidth as the minimum node width and
            ' _defaultBoxHeight for row heights.
            ts = graphics.MeasureString("Vice President" & vbCrLf & "Line 2", _font)
            _defaultBoxWidth = CInt(ts.Width + 10)
            _defaultBoxHeight = CInt(ts.Height + 10)

            ' preprocesst drawings to gather size-dimensional information about treechart
            PrepassRoutines(graphics, Me._model.Nodes, VerticalOrientation)
            ' now draws node structure onscreen

            ' try to draw normally
            If DrawNodesSub(Me._model.Nodes, 0, graphics) = False Then
                ' if can't draw nodes in normal horizontal orientation, try to draw them vertical
                Paint(graphics, True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Draws one sibling collection at a given depth and recurses into each node's children right
    ''' after drawing it, so a parent is always placed before its children. A False from any
    ''' horizontal-mode draw propagates up through every recursive call; null or empty collections
    ''' return True.
    ''' </summary>
    Function DrawNodesSub(ByVal nodes As TreeChartNodeCollection, ByVal level As Integer, ByVal graphics As System.Drawing.Graphics) As Boolean
        Dim nlinfo As NodeLevelInfo
        If Not (nodes Is Nothing) AndAlso nodes.Count > 0 Then
            Dim DrawingsuccessfullyCompleted As Boolean = True
            ' One NodeLevelInfo is shared by every node at this depth regardless of parent, so its
            ' Location records the last box drawn on that row and children of later parents
            ' continue to the right of it.
            nlinfo = Me._nodeLevels(level)
            ' now draws node structure onscreen
            For Each node As TreeChartNode In nodes
                ' In horizontal mode rows are stacked by depth: with box height 40, depth 2 gets Y
                ' = 20 + 2 × (40 + 50) = 200; in vertical mode all coordinates already come from
                ' the prepass.
                Try
                    ' horizontal orientation node drawing purposes
                    If Me._triggerVerticalOrientation = False Then
                        ' CurrentLeaf counts boxes placed on this row during this paint; the first
                        ' starts at the row's start X, each later one at the previous box's right
                        ' edge plus _boxSpacing, e.g. previous X 110 and width 100 give 230.
                        nlinfo.CurrentLeaf = nlinfo.CurrentLeaf + 1
                        ' set X coordinates
                        If nlinfo.CurrentLeaf = 1 Then
                            node.Location.X = nlinfo.Location.X
                        Else
                            node.Location.X = nlinfo.Location.X + nlinfo.Location.Width + _boxSpacing
                        End If
                        ' set Y coordinates
                        node.Location.Y = _margin + level * (_defaultBoxHeight + _rowSpacing)
                        ' set NODE size
                        node.Location.Height = Me._defaultBoxHeight
                    End If

                    ' draw NODES
                    DrawingsuccessfullyCompleted = DrawNode(graphics, node)

                    'draw LINES
                    If DrawingsuccessfullyCompleted = True Then
                        ' Lines are drawn after the box, using this node's final location and the
                        ' parent's location set earlier in the walk.
                        DrawLines(graphics, node, node.ParentNode)
                        ' recording purposes
                        nlinfo.LastLeafID = node.ID
                        ' The drawn box becomes the anchor for the next box placed on this row.
                        nlinfo.Location.X = node.Location.X
                        nlinfo.Location.Width = node.Location.Width
                        nlinfo.Location.Y = node.Location.Y
                        nlinfo.Location.Height = node.Location.Height
                    End If

                    ' check whether to continue drawings gong or simply exit because we are trying to draw something not properly
                    If DrawingsuccessfullyCompleted = False And Me._triggerVerticalOrientation = False Then
                        ' A failed draw stops horizontal drawing so Paint can retry vertically; in
                        ' vertical mode drawing carries on.
                        Return False
                    End If
                    If Me.DrawNodesSub(node.Nodes, level + 1, graphics) = False Then
                        Return False
                    End If
                Catch ex As Exception
                    Throw
                End Try
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Fill order matters: a black shadow offset 5 right and down comes first, the white box covers
    ''' most of it, then the centered title and subtitle inset 5 from the top, then the border.
    ''' </summary>
    Private Function DrawNode(ByVal graphics As Graphics, ByVal node As TreeChartNode) As Boolean
        Dim DrawOk As Boolean = True
        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center

        ' draw nodes from treechartnodecollection.

        ' define bounding rectangles
        Dim StringBoundingRectangle As New RectangleF(node.Location.X, node.Location.Y + 5, node.Location.Width, node.Location.Height - 5)
        Dim BoxShadowRectangle As New Rectangle(node.Location.X + 5, node.Location.Y + 5, node.Location.Width, node.Location.Height)
        Dim BoxitselfRectangle As New Rectangle(node.Location.X, node.Location.Y, node.Location.Width, node.Location.Height)

        With graphics
            ' draw box shadow
            .FillRectangle(Brushes.Black, BoxShadowRectangle)
            ' draw box itself
            .FillRectangle(Brushes.White, BoxitselfRectangle)
            ' draw title on box
            .DrawString(node.Title & vbCrLf & node.Subtitle, _font, Brushes.Black, StringBoundingRectangle, sf)
            ' draw box perimeter
            .DrawRectangle(Pens.Black, BoxitselfRectangle)
        End With

        Return DrawOk
    End Function
    ''' <summary>
    ''' Roots get no connector. In vertical mode the trunk runs down from the parent's bottom, a
    ''' quarter default box width inside its left edge, to the child's vertical middle, then right
    ''' to the child's left edge, which sits 0.75 default box widths further right per depth.
    ''' </summary>
    Private Sub DrawLines(ByVal graphics As Graphics, ByVal node As TreeChartNode, ByVal ParentNode As TreeChartNode)
        If ParentNode Is Nothing Then
            Return
        End If
        ' Horizontal mode draws an elbow: down from the parent's bottom centre by half the row
        ' spacing, across to the child's centre X, then down to the child's top; parent X 100,
        ' width 80, bottom 60 and row spacing 50 bend at (140, 85).
        If Me._triggerVerticalOrientation = False Then
            ' draw line from parent
            graphics.DrawLine(Pens.Black, ParentNode.Location.X + ParentNode.Location.Width \ 2, _
                                  ParentNode.Location.Y + ParentNode.Location.Height, _
                                  ParentNode.Location.X + ParentNode.Location.Width \ 2, _
                                  ParentNode.Location.Y + ParentNode.Location.Height + Me._rowSpacing \ 2)

            ' draw line from current node
            Dim ValueX As Object = node.Location.X + node.Location.Width \ 2
            graphics.DrawLine(Pens.Black, ParentNode.Location.X + ParentNode.Location.Width \ 2, _
                                  ParentNode.Location.Y + ParentNode.Location.Height + Me._rowSpacing \ 2, _
                                  ValueX, _
                                  ParentNode.Location.Y + ParentNode.Location.Height + Me._rowSpacing \ 2)
            graphics.DrawLine(Pens.Black, ValueX, _
                                  ParentNode.Location.Y + ParentNode.Location.Height + Me._rowSpacing \ 2, _
                                  ValueX, _
                                  node.Location.Y)
        Else
            ' draw line from parent
            graphics.DrawLine(Pens.Black, ParentNode.Location.X + Me._defaultBoxWidth \ 4, _
                              ParentNode.Location.Y + ParentNode.Location.Height, _
                              ParentNode.Location.X + Me._defaultBoxWidth \ 4, _
                              node.Location.Y + Me._defaultBoxHeight \ 2)

            ' draw line from current node
            graphics.DrawLine(Pens.Black, ParentNode.Location.X + Me._defaultBoxWidth \ 4, _
                        node.Location.Y + Me._defaultBoxHeight \ 2, _
                        node.Location.X, _
                        node.Location.Y + Me._defaultBoxHeight \ 2)
        End If

    End Sub

    Private _width As Integer
    Private _height As Integer
    ''' <summary>
    ''' Space available for the chart: horizontal layout is abandoned when the widest row plus
    ''' shadow exceeds Width − BoxSpacing − 2 × margin, and rows narrower than Width are centered.
    ''' </summary>
    Public Property Width() As Integer
        Get
            Width = _width
        End Get
        Set(ByVal Value As Integer)
            _width = Value
        End Set
    End Property
    ''' <summary>
    ''' Not read by the layout; the chart's own height is computed into _treeChartHeight.
    ''' </summary>
    Public Property Height() As Integer
        Get
            Height = _height
        End Get
        Set(ByVal Value As Integer)
            _height = Value
        End Set
    End Property

    Private _backColor As Color
    ''' <summary>
    ''' Fill used to clear the surface at the start of every Paint.
    ''' </summary>
    Public Property BackColor() As Color
        Get
            Return _backColor
        End Get
        Set(ByVal Value As Color)
            _backColor = Value
        End Set
    End Property

    ''' <summary>
    ''' One entry per tree depth, indexed by depth, rebuilt by each prepass.
    ''' </summary>
    Private _nodeLevels As New System.Collections.ObjectModel.Collection(Of NodeLevelInfo)
    ''' <summary>
    ''' Horizontal gap between boxes on a row in horizontal mode, and vertical gap between
    ''' consecutive boxes in vertical mode.
    ''' </summary>
    Private _boxSpacing As Integer = 20
    Private _margin As Integer = 20
    ''' <summary>
    ''' Counted twice in every chart width and height computed here, once per side.
    ''' </summary>
    Private _shadowOffset As Integer = 10
    Private _defaultBoxWidth As Integer
    Private _defaultBoxHeight As Integer
    ''' <summary>
    ''' Chart extent without margins; ChartSize adds them.
    ''' </summary>
    Private _treeChartWidth As Integer
    Private _treeChartHeight As Integer
    ''' <summary>
    ''' Orientation chosen by the latest prepass; DrawNodesSub and DrawLines branch on it.
    ''' </summary>
    Private _triggerVerticalOrientation As Boolean = False
    ''' <summary>
    ''' Vertical gap between depth rows in horizontal mode; connectors bend halfway across it.
    ''' </summary>
    Private _rowSpacing As Integer = 50
        ''' <summary>
        ''' in  horizontal orietnation specifies the amount of horizontal space that will separate two boxes
        ''' </summary>
    Public Property BoxSpacing() As Integer
        Get
            Return _boxSpacing
        End Get
        Set(ByVal value As Integer)
            _boxSpacing = value
        End Set
    End Property
    ''' <summary>
    ''' Size of the chart drawn by the last Paint, margins included: what an image of the whole
    ''' chart needs.
    ''' </summary>
    Public ReadOnly Property ChartSize() As Size
        Get
            Return New Size(_treeChartWidth + 2 * _margin, _treeChartHeight + 2 * _margin)
        End Get
    End Property
    ''' <summary>
    ''' Used for both measuring and drawing, so measured widths match the drawn text.
    ''' </summary>
    Private _font As Font
    Public Property Font() As Font
        Get
            Return _font
        End Get
        Set(ByVal Value As Font)
            _font = Value
        End Set
    End Property

    ''' <summary>
    ''' The order is required: per-depth widths must exist before chart width and orientation are
    ''' computed, and both before positions are assigned.
    ''' </summary>
    Private Sub PrepassRoutines(ByVal graphics As Graphics, ByVal nodes As TreeChartNodeCollection, Optional ByVal VerticalOrientation As Boolean = False)
        _nodeLevels.Clear()
        GenerateNodeLevelInfoSub(graphics, 0, nodes)
        CalculateTreeChartWidths(VerticalOrientation)
        If Me._triggerVerticalOrientation Then
            GenerateNodeLevelInfoVerticalOrientation()
        Else
            GenerateNodeLevelInfoHorizontalOrientation()
        End If
    End Sub
    ''' <summary>
    ''' Walks the tree depth-first, measuring each node and accumulating per-depth counts and
    ''' widths; recursion only goes one depth deeper at a time, so a missing level is always the
    ''' next index and the Add lands at index level.
    ''' </summary>
    Private Sub GenerateNodeLevelInfoSub(ByVal graphics As Graphics, ByVal level As Integer, ByVal nodes As TreeChartNodeCollection)
        Dim treenode As TreeChartNode
        Dim MeasuredString As SizeF
        For Each treenode In nodes
            If level + 1 > _nodeLevels.Count Then
                _nodeLevels.Add(New NodeLevelInfo)
                With _nodeLevels.Item(level)
                    .Level = level
                End With
            End If
            MeasuredString = graphics.MeasureString(treenode.Title & vbCrLf & treenode.Subtitle, Me._font)
            ' Width is text width plus 10 but never below the default box width; the bare text
            ' height set here is later replaced by the default box height during placement.
            treenode.Location.Width = CInt(MeasuredString.Width + 10)
            If treenode.Location.Width < Me._defaultBoxWidth Then
                treenode.Location.Width = Me._defaultBoxWidth
            End If
            treenode.Location.Height = CInt(MeasuredString.Height)

            With _nodeLevels(level)
                .LeafCount = .LeafCount + 1
                .TotalWidth = .TotalWidth + treenode.Location.Width
                ' Below depth 0 each box after the first adds one BoxSpacing gap, e.g. widths 100,
                ' 120, 100 with spacing 20 total 100 + 140 + 120 = 360; depth 0 never adds gaps.
                If level > 0 And .LeafCount > 1 Then
                    .TotalWidth = .TotalWidth + BoxSpacing
                End If
            End With

            ' Only a null child collection is skipped; an empty one loops zero times and adds no
            ' level.
            If Not (treenode.Nodes Is Nothing) Then
                GenerateNodeLevelInfoSub(graphics, level + 1, treenode.Nodes)
            End If
        Next
    End Sub
    ''' <summary>
    ''' In vertical mode the chart width becomes the largest right edge reached, replacing the
    ''' widest-row value from CalculateTreeChartWidths.
    ''' </summary>
    Private Sub GenerateNodeLevelInfoVerticalOrientation()
        Dim nodeCount As Integer = 1
        Dim newTreechartWidth As Integer = 0
        GenerateNodeLevelInfoVerticalOrientationSub(Me._model.Nodes, 0, nodeCount, newTreechartWidth)
        Me._treeChartWidth = newTreechartWidth
    End Sub
    ''' <summary>
    ''' Assigns coordinates in pre-order so each node gets its own row in visit order; nodeCount and
    ''' newTreechartWidth are ByRef, so the counter and running maximum are shared across the whole
    ''' recursion.
    ''' </summary>
    Private Sub GenerateNodeLevelInfoVerticalOrientationSub(ByRef nodes As TreeChartNodeCollection, ByVal level As Integer, ByRef nodeCount As Integer, ByRef newTreechartWidth As Integer)
        Dim treenode As TreeChartNode
        For Each treenode In nodes
            ' now begins assigning location values
            With treenode
                ' first compute and assign coordinates
                .Location.X = _margin + Me._defaultBoxWidth * 0.75 * level
                ' X indents 0.75 default box widths per depth, e.g. box width 100 at depth 2 gives
                ' 20 + 150 = 170; the tracked width is the right edge minus the margin plus shadow
                ' room on both sides.
                If newTreechartWidth < .Location.X + .Location.Width - _margin + 2 * Me._shadowOffset Then
                    newTreechartWidth = .Location.X + .Location.Width - _margin + 2 * Me._shadowOffset
                End If
                ' Y uses the pre-order index: with box height 40 and spacing 20 the third node
                ' visited sits at 20 + 2 × 60 = 140.
                .Location.Y = _margin + (nodeCount - 1) * (Me._defaultBoxHeight + BoxSpacing)
                .Location.Height = Me._defaultBoxHeight

                ' increase node counter
                nodeCount = nodeCount + 1

                ' following code recursively runs through every child node in collection
                If Not (treenode.Nodes Is Nothing) AndAlso treenode.Nodes.Count > 0 Then
                    Me.GenerateNodeLevelInfoVerticalOrientationSub(.Nodes, level + 1, nodeCount, newTreechartWidth)
                End If
            End With
        Next
    End Sub
    ''' <summary>
    ''' A row narrower than Width is centered in the chart width and clamped to the margin,
    ''' otherwise it starts at the margin; chart width 380 and row total 200 give (380 − 200) \ 2 +
    ''' 20 = 110.
    ''' </summary>
    Private Sub GenerateNodeLevelInfoHorizontalOrientation()
        Dim nli As NodeLevelInfo
        For Each nli In _nodeLevels
            With nli
                If .TotalWidth < Me.Width Then
                    .BoxSpacing = Me.BoxSpacing
                    .Location.X = (_treeChartWidth - .TotalWidth) \ 2 + _margin
                    If .Location.X < _margin Then
                        .Location.X = _margin
                    End If
                Else
                    .BoxSpacing = Me.BoxSpacing
                    .Location.X = _margin
                End If
            End With
        Next

    End Sub
    Private Sub OLDGenerateNodeLevelInfoHorizontalOrientation()
        Dim nli As NodeLevelInfo
        For Each nli In _nodeLevels
            With nli
                If .TotalWidth < Me.Width Then
                    .TotalWidth = .TotalWidth - (.LeafCount - 1) * Me.BoxSpacing
                    .BoxSpacing = (_treeChartWidth - .TotalWidth) \ (.LeafCount + 1)
                    .TotalWidth = .TotalWidth + (.LeafCount - 1) * .BoxSpacing
                    .Location.X = (_treeChartWidth - .TotalWidth) \ 2 + _margin
                    If .Location.X < _margin Then
                        .Location.X = _margin
                    End If
                Else
                    .BoxSpacing = Me.BoxSpacing
                    .Location.X = _margin
                End If
            End With
        Next

    End Sub
    ''' <summary>
    ''' Computes generated treechart's width
    ''' </summary>
    Private Sub CalculateTreeChartWidths(Optional ByVal VerticalOrientation As Boolean = False)

        ' computes treechart's new width
        Me._treeChartWidth = 0
        ' The chart width is the widest row plus shadow room on both sides, e.g. 360 + 2 × 10 =
        ' 380.
        Dim nli As NodeLevelInfo
        For Each nli In Me._nodeLevels
            With nli
                ' if larger width is found, use this as the new overall width for all treechart plates
                If .TotalWidth + (2 * Me._shadowOffset) > Me._treeChartWidth Then
                    Me._treeChartWidth = .TotalWidth + (2 * Me._shadowOffset)
                End If
            End With
        Next
        ' A forced vertical request wins; otherwise vertical is chosen when the chart is wider
        ' than Width less one BoxSpacing and both margins, e.g. 800 − 20 − 40 = 740.
        If VerticalOrientation = True Then
            _triggerVerticalOrientation = VerticalOrientation
        Else
            Me._triggerVerticalOrientation = Me._treeChartWidth > (Me._width - BoxSpacing - (2 * Me._margin))
        End If

        ' Vertical height stacks CountNodesInTree boxes with BoxSpacing between them; horizontal
        ' height stacks one row per depth with _rowSpacing between, e.g. 3 depths of height 40
        ' give 120 + 100 + 20 = 240.
        If Me._triggerVerticalOrientation = True Then
            Dim treeNodesCount As Integer = Me.Model.Nodes.CountNodesInTree()
            Me._treeChartHeight = Me._defaultBoxHeight * treeNodesCount + Me.BoxSpacing * (treeNodesCount - 1) + 2 * Me._shadowOffset
        Else
            Me._treeChartHeight = Me._nodeLevels.Count * Me._defaultBoxHeight + (Me._nodeLevels.Count - 1) * _rowSpacing + 2 * Me._shadowOffset
        End If
    End Sub

End Class
