Imports C1.C1Preview
Imports Renvetro.Data
Imports Renvetro.Data.Sections
Imports Renvetro.Publish
Imports Renvetro.TSD
Imports Renvetro.TSD.Entity
Imports Renvetro.TSD.Adapters
Imports Renvetro.TSD.Interfaces
Imports Renvetro.TSD.Interpreter

Public Class RenderPublishTextNode : Inherits RenderPublishNode
    Public Sub New(ByVal publishProvider As C1PublishProvider, ByVal PublishSectionNodeStack As Stack(Of PublishSectionNode))
        MyBase.new(publishProvider, PublishSectionNodeStack)

    End Sub

    ''' <summary>
    ''' Applies every class named "body" (any case) to both docStyle and paragraphStyle, changing
    ''' them in place. Returns the adapter of the last match, or Nothing when there is none.
    ''' </summary>
    Private Shared Function GetAdapter(ByVal classCollection As List(Of Renvetro.TSD.Entity.StyleClassEntity.StyleClass), ByVal docStyle As Renvetro.TSD.Entity.DocStyleEntity.DocStyle, ByVal paragraphStyle As Renvetro.TSD.Entity.DocStyleEntity.DocStyle) As StyleClassAdapter
        Dim scAdapter As StyleClassAdapter
        For Each theClass As StyleClassEntity.StyleClass In classCollection
            If theClass.Name.ToLower = "body" Then

                scAdapter = New StyleClassAdapter(theClass, docStyle)
                scAdapter.Adapt()
                'add paragraph
                scAdapter = New StyleClassAdapter(theClass, paragraphStyle)
                scAdapter.Adapt()

            End If
        Next

        Return scAdapter

    End Function

    ''' <summary>
    ''' Rebuilds classCollection from the section's style items and silently skips any item whose
    ''' HTML fails to interpret. It also overwrites the provider's padding with the section margins.
    ''' </summary>
    Private Sub HydrateDefaultStyles(ByRef classCollection As List(Of Renvetro.TSD.Entity.StyleClassEntity.StyleClass), ByRef docStyle As Renvetro.TSD.Entity.DocStyleEntity.DocStyle, ByRef paragraphStyle As Renvetro.TSD.Entity.DocStyleEntity.DocStyle)

        Dim DocStyleInterpreter As Renvetro.TSD.Interpreter.DocStyleInterpreter
        Dim adapter As StyleClassAdapter
        Dim pageSetup As PageSetup

        classCollection = New List(Of StyleClassEntity.StyleClass)
        For Each da As Styles.StyleItem In Me.RetrieveStyleItems
            Try
                DocStyleInterpreter = New Renvetro.TSD.Interpreter.DocStyleInterpreter(da.SerializeToHTML, False)
                DocStyleInterpreter.Interpret()
                classCollection.AddRange(DocStyleInterpreter.Classes)
            Catch ex As Exception

            End Try
        Next

        'get default style class from section 
        'assume only one section exists
        docStyle = New Renvetro.TSD.Entity.DocStyleEntity.DocStyle
        paragraphStyle = New Renvetro.TSD.Entity.DocStyleEntity.DocStyle
        ' Every paragraph gets 12pt spacing below it.
        paragraphStyle.Padding.BOTTOM.Value = New Renvetro.TSD.Entity.DocStyleEntity.DocUnit("12pt")


        pageSetup = Me.PublishSectionNodeStack.Peek().Head.PageSetup
        ' Margins are taken as inches here.
        Me.PublishProvider.Style.Padding.Left = New Unit(pageSetup.Margins.Left, UnitTypeEnum.Inch)
        Me.PublishProvider.Style.Padding.Right = New Unit(pageSetup.Margins.Right, UnitTypeEnum.Inch)
        Me.PublishProvider.Style.Padding.Top = New Unit(pageSetup.Margins.Top, UnitTypeEnum.Inch)
        Me.PublishProvider.Style.Padding.Bottom = New Unit(pageSetup.Margins.Bottom, UnitTypeEnum.Inch)

        'add indent ,use indent from page-setup
        docStyle.Padding.LEFT.Value = New Renvetro.TSD.Entity.DocStyleEntity.DocUnit(pageSetup.Margins.ContentIndent & "in")
        'hydrate adapter
        adapter = GetAdapter(classCollection, docStyle, paragraphStyle)
        ' apply topic font if has one. Default system font otherwise.
        For Each scClass As Renvetro.TSD.Entity.StyleClassEntity.StyleClass In classCollection
            ' "topicfont" is applied after "body", so its settings override body on docStyle.
            ' paragraphStyle is not touched.
            If scClass.Name.ToLower = "topicfont" Then
                adapter = New StyleClassAdapter(scClass, docStyle)
                adapter.Adapt()
            End If
        Next

    End Sub

    Private Sub ProgressChanged()
        Me.PublishProvider.OnProgressChanged(Me, Nothing)
    End Sub
    ''' <summary>
    ''' Executes specific render code for the node of PublishTextNode class
    ''' </summary>
    ''' <param name="node"></param>
    ''' <remarks>
    ''' <para>Parses textual html block into C1RenderArea</para>
    ''' </remarks>
    Public Overrides Sub Execute(ByVal node As Publish.PublishNode)
        Dim classCollection As New List(Of StyleClassEntity.StyleClass)
        Dim docStyle As New Renvetro.TSD.Entity.DocStyleEntity.DocStyle
        Dim paragraphStyle As New Renvetro.TSD.Entity.DocStyleEntity.DocStyle

        Dim pt As PublishTextNode
        Dim ra As New RenderArea
        Dim rtTitle As RenderText

        Dim titleStyle As String


        pt = node
        ' ApplyPageBreakRule may return a different area, so ra must be reassigned from its
        ' result.
        titleStyle = GetTitleStyle(node)

        ' prepare the RenderArea and add the heading to the render-area
        ra = MyBase.ApplyPageBreakRule(ra, node)
        'insure that the area only splits across pages when it is larger than a page
        ra.SplitVertBehavior = C1.C1Preview.SplitBehaviorEnum.SplitIfLarge


        ' Must run before PopulateContentBlock, which uses the classes and styles filled here.
        HydrateDefaultStyles(classCollection, docStyle, paragraphStyle)

        ' The heading is added before the body so it comes first. It is Nothing when GetHeading
        ' creates none.
        rtTitle = SetHeading(node, ra, titleStyle)

        ' add the body content to the ra
        PopulateContentBlock(classCollection, docStyle, paragraphStyle, ra, pt)

        ' add the complete rendered RenderArea to the body CurrentSection
        Me.PublishProvider.CurrentSectionRenderArea.Children.Add(ra)

        ' Passes rtTitle as it is, even when no heading was created.
        PopulateTOCEntry(node, rtTitle)

    End Sub

    ''' <summary>
    ''' Check the RefItem for an IOutlineNode and check for a ".0" outline number. A ".0" indicator
    ''' signifies that the outline number is for a heading, and not a topic. We want the Word-style
    ''' header in the case of a heading, but the normal body style in the case of a topic.
    ''' </summary>
    ''' <param name="node"></param>
    ''' <returns>String. "Headings" or "SubHeadings".</returns>
    ''' <remarks></remarks>
    Private Shared Function GetTitleStyle(ByVal node As Renvetro.Publish.PublishNode) As String

        ' Examples: "3.0" gives Headings, "3.2" gives SubHeadings, and a missing or empty outline
        ' number gives Headings. A RefItem that does not implement IOutlineNode also
        ' gives Headings.
        Dim strReturn As String = "Headings"
        If Not (node.RefItem Is Nothing) AndAlso TypeOf (node.RefItem) Is Renvetro.Data.IOutlineNode Then
            Dim onResults As Renvetro.Data.IOutlineNode = CType(node.RefItem, Renvetro.Data.IOutlineNode)
            If onResults.OutlineNumber IsNot Nothing AndAlso onResults.OutlineNumber <> "" Then
                If Not Right(onResults.OutlineNumber, 2) = ".0" Then strReturn = "SubHeadings"
            End If

        End If

        'If the outline number has ".0" in the ending numbers then it is a heading.

        Return strReturn
    End Function


    ''' <summary>
    ''' Creates the heading and sets it on the renderArea
    ''' </summary>
    Private Function SetHeading(ByVal node As Renvetro.Publish.PublishNode, ByVal ra As C1.C1Preview.RenderArea, ByVal titleStyleName As String) As C1.C1Preview.RenderText

        Dim rt As C1.C1Preview.RenderText = Me.GetHeading(node.Title, titleStyleName)
        ' add the renderText to the ra
        ' only when a heading was created
        If rt IsNot Nothing Then
            ra.Children.Add(rt)
        End If
        Return rt
    End Function

    ''' <summary>
    ''' Populates the renderArea with the complete body content
    ''' </summary>    
    ''' <param name="classCollection"></param>
    ''' <param name="docStyle"></param>
    ''' <param name="paragraphStyle"></param>
    ''' <param name="ra"></param>
    ''' <param name="publishTextNode"></param>
    ''' <remarks></remarks>
    Private Sub PopulateContentBlock(ByVal classCollection As List(Of StyleClassEntity.StyleClass), _
                                     ByVal docStyle As DocStyleEntity.DocStyle, _
                                     ByVal paragraphStyle As DocStyleEntity.DocStyle, _
                                     ByVal ra As C1.C1Preview.RenderArea, _
                                     ByVal publishTextNode As PublishTextNode)

        'OK, right before we call the TSD, let's see if we can stop a blank page in the Component1's cvPublish tool
        'If the node is empty, then send a &nbsp; instead of a null.  This will force Component1 to be consistent with Word.
        'First sequence has to do with the scenario where the text is set to null.

        If publishTextNode.Text Is Nothing Then publishTextNode.Text = "<p>&nbsp;&nbsp;&nbsp;</p>"
        ' Blank text is written back onto the node itself, not only used for rendering.
        If publishTextNode.Text.Trim.Length = 0 Then publishTextNode.Text = "<p>&nbsp;&nbsp;&nbsp;</p>"

        'create and process StructuredTagDoc

        Dim tagDoc As New StructuredTagDoc(publishTextNode.Text, docStyle, classCollection)
        tagDoc.Process()

        'now accept the visitor and provide the C1_RenderTextObject
        Me.PublishProvider.UseProgressNotification = False

        ' Converts the interpreted tag tree into C1 render objects, using the node's embedded
        ' images and the paragraph style.
        Dim docComponentToC1RenderObjectFormationVisitor As New DocComponentToC1RenderObjectFormationVisitor(publishTextNode.EmbeddedImages, tagDoc.DocTreeTagInterpreter.Root, paragraphStyle)
        tagDoc.Accept(docComponentToC1RenderObjectFormationVisitor)
        ra.Children.Add(docComponentToC1RenderObjectFormationVisitor.ParentRenderObject)

    End Sub


    Private Sub PopulateTOCEntry(ByVal node As Renvetro.Publish.PublishNode, ByVal rtHeading As C1.C1Preview.RenderText)
        ' add a TOC entry for the heading
        If Not (Me.PublishProvider.RenderTOC Is Nothing) Then
            ' Without an IOutlineNode reference, the entry sits at level 1.
            Dim nLevel As Integer = 1

            If Not node.RefItem Is Nothing AndAlso TypeOf (node.RefItem) Is Renvetro.Data.IOutlineNode Then
                Dim sOutlineNumber As String
                sOutlineNumber = CType(node.RefItem, Renvetro.Data.IOutlineNode).OutlineNumber

                If sOutlineNumber IsNot Nothing Then
                    Dim arrOutlineLevels As String() = sOutlineNumber.Split(New Char() {"."c})
                    Dim nArrayCount As Integer

                    If sOutlineNumber IsNot Nothing Then
                        ' The level is the segment count, minus one when the last segment is zero
                        ' or non-numeric (Val gives 0). "2" gives 1, "2.0" gives 1, "2.3" gives 2,
                        ' "2.3.1" gives 3, and "" gives 0.
                        nArrayCount = arrOutlineLevels.Length - 1
                        If Val(arrOutlineLevels(arrOutlineLevels.Length - 1)) > 0 Then
                            nLevel = nArrayCount + 1
                        Else
                            nLevel = nArrayCount
                        End If
                    End If


                End If
            End If
            Me.PublishProvider.RenderTOC.AddItem(node.Title, rtHeading, nLevel)
        End If


    End Sub
End Class
