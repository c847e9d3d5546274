Imports System.IO
Imports System.Windows.Forms
Imports Renvetro.Data
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Outline
Imports Xunit

''' <summary>
''' Shares the one-at-a-time xUnit collection with the other tests that open windows.
''' </summary>
<Collection("Wizard windows")>
Public Class DocumentOutlineTests

    ' The Desktop's plan document, as far as the outline reads it.
    Private Class PlanDocument
        Implements Renvetro.Document.IDocument
        ''' <summary>
        ''' These events exist only to satisfy IDocument; this class never raises them.
        ''' </summary>
        Public Event AfterOpen(sender As Object, e As EventArgs) Implements Renvetro.Document.IDocument.AfterOpen
        Public Event OnClose(sender As Object, e As EventArgs) Implements Renvetro.Document.IDocument.OnClose
        Public Event GetSeedDocument(Sender As Object, SeedDocument As Renvetro.Document.SeedDocumentEventArgs) Implements Renvetro.Document.IDocument.GetSeedDocument
        Public Event UpdateProgress(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Implements Renvetro.Document.IDocument.UpdateProgress
        Public Event CurrentOutlineChanged(sender As Object, e As EventArgs) Implements Renvetro.Document.IDocument.CurrentOutlineChanged
        ''' <summary>
        ''' The lifecycle members are empty: nothing opens, saves or closes through this document,
        ''' and OpenPlan loads the model directly.
        ''' </summary>
        Public Sub StartNew(Filename As String) Implements Renvetro.Document.IDocument.StartNew
        End Sub
        Public Sub SoftStartNew(Filename As String) Implements Renvetro.Document.IDocument.SoftStartNew
        End Sub
        Public Sub FinishSoftStartNew() Implements Renvetro.Document.IDocument.FinishSoftStartNew
        End Sub
        Public Sub Open(Filename As String, Optional FullHydration As Boolean = True) Implements Renvetro.Document.IDocument.Open
        End Sub
        Public Sub SoftOpen(Filename As String, Optional FullHydration As Boolean = False) Implements Renvetro.Document.IDocument.SoftOpen
        End Sub
        Public Sub FinishSoftOpen(Filename As String, Instructions As List(Of Renvetro.Document.IDelayedInstruction)) Implements Renvetro.Document.IDocument.FinishSoftOpen
        End Sub
        Public Sub Close() Implements Renvetro.Document.IDocument.Close
        End Sub
        Public Sub Save(Filename As String) Implements Renvetro.Document.IDocument.Save
        End Sub
        Public Sub Save(Stream As Stream) Implements Renvetro.Document.IDocument.Save
        End Sub
        Public Property ContentModel As ContentModel Implements Renvetro.Document.IDocument.ContentModel
        Public Property OutlineId As String = "Main" Implements Renvetro.Document.IDocument.OutlineId
        Public ReadOnly Property CurrentOutline As IOutlineNodeCollection Implements Renvetro.Document.IDocument.CurrentOutline
            Get
                ' Reads the outline group named by OutlineId, "Main" unless set otherwise, which
                ' is the same ID as the Relationships element in PlanXml.
                Return ContentModel.OutlineGroups(OutlineId)
            End Get
        End Property
        Public Property DataItemInfo As Renvetro.Document.DataItemInfo Implements Renvetro.Document.IDocument.DataItemInfo
        ''' <summary>
        ''' Each instance starts with its own empty dictionary.
        ''' </summary>
        Public ReadOnly Property OutlineNodesCollections As New Dictionary(Of String, IOutlineNodeCollection) Implements Renvetro.Document.IDocument.OutlineNodesCollections
        Public Sub ResetOutlineNodes() Implements Renvetro.Document.IDocument.ResetOutlineNodes
        End Sub
        Public Property IsDirty As Boolean Implements Renvetro.Document.IDocument.IsDirty
    End Class

    ''' <summary>
    ''' PlanBody is the single root, holding Intro, the Market topic and Company in that order, the
    ''' tree the first assert expects. Market is the only Topics item.
    ''' </summary>
    Private Const PlanXml As String = _
        "<FenbeTix Ver=""10.0.0""><DataGroups><Sections ID=""Sections"">" & _
        "<SectionItem ID=""PlanBody""><Title>Plan Body</Title></SectionItem><SectionItem ID=""Intro""><Title>Intro</Title></SectionItem>" & _
        "<SectionItem ID=""Company""><Title>Company</Title></SectionItem></Sections>" & _
        "<Topics ID=""Topics""><TopicItem ID=""Market""><Title>Market</Title></TopicItem></Topics></DataGroups>" & _
        "<SettingGroups><PlanSettings ID=""PlanSettings""/><TableSettings ID=""TableSettings""/><PlanInfo ID=""PlanInfo""/></SettingGroups>" & _
        "<RelationshipGroups><Relationships ID=""Main""><RelationNode ID=""Sections/PlanBody"">" & _
        "<RelationNode ID=""Sections/Intro""/><RelationNode ID=""Topics/Market""/><RelationNode ID=""Sections/Company""/>" & _
        "</RelationNode></Relationships></RelationshipGroups></FenbeTix>"

    Private Shared Function NewType(id As String, canContainChildren As Boolean) As Renvetro.Document.DataType
        Dim t As New Renvetro.Document.DataType
        ' Name repeats Id. The tests rely on CanContainChildren being true for Sections and false
        ' for Topics when they check CanDemote.
        t.Id = id : t.Name = id : t.CanMove = True : t.CanBeCreated = True : t.CanContainChildren = canContainChildren
        Return t
    End Function

    ' The plan in the file at path, with section and topic types, as the outline is given it.
    Private Shared Function OpenPlan(path As String) As PlanDocument
        Dim model As New FenbeTixModel
        model.OpenDocument(path)
        Dim doc As New PlanDocument With {.ContentModel = model, .DataItemInfo = New Renvetro.Document.DataItemInfo}
        doc.DataItemInfo.DataTypes = New Renvetro.Document.DataTypes From {NewType("Sections", True), NewType("Topics", False)}
        doc.DataItemInfo.DataGroups = New Renvetro.Document.DataGroups
        Return doc
    End Function

    ''' <summary>
    ''' Renders nodes as comma-separated CleanTitles, with each node's children in parentheses,
    ''' nested as deep as the tree goes. A childless node gets no parentheses. Every TreeNode must
    ''' also be an IOutlineNode, or the cast throws.
    ''' </summary>
    Private Shared Function Titles(nodes As TreeNodeCollection) As String
        Dim s As New List(Of String)
        For Each n As TreeNode In nodes
            s.Add(CType(n, IOutlineNode).CleanTitle & If(n.Nodes.Count > 0, "(" & Titles(n.Nodes) & ")", ""))
        Next
        Return String.Join(",", s)
    End Function

    ' The Desktop's outline of a plan: an item inserted through the insert dialog, renamed,
    ' moved up, demoted into a section, promoted back, and deleted; each change reaches the plan's
    ' relationships and the tree, and a topic, which cannot hold items, takes no demotion.
    <Fact>
    Public Sub OutlineEditsReachThePlanAndTheTree()
        Dim path As String = IO.Path.GetTempFileName()
        Try
            File.WriteAllText(path, PlanXml)
            Dim doc As PlanDocument = OpenPlan(path)
            Dim model As ContentModel = doc.ContentModel

            ' Using disposes the form and the outline at the end, even when an assert fails.
            Using form As New Form, outline As New DocumentOutline
                form.Controls.Add(outline)
                form.Show()
                outline.Document = doc
                ' Single throws unless the outline holds exactly one TreeView.
                Dim tree As TreeView = outline.Controls.OfType(Of TreeView).Single
                Assert.Equal("Plan Body(Intro,Market,Company)", Titles(tree.Nodes))
                ' The tree is rebuilt after each change, so nodes are looked up again.
                Dim body As Func(Of TreeNode) = Function() tree.Nodes(0)
                Dim main As IRelationNodeCollection = model.Data.RelationshipGroups("Main")

                ' Insert a new topic into Intro: the dialog is answered with OK.
                outline.SelectItem(body().Nodes(0))
                ' This is the same polling as in the section dialog tests: every 200 ms on the UI
                ' thread, stopped before answering so the answer runs once, and armed before
                ' Execute.
                Dim timer As New Timer With {.Interval = 200}
                AddHandler timer.Tick, Sub()
                                           Dim dialog As FormInsert = Application.OpenForms.OfType(Of FormInsert).SingleOrDefault
                                           If dialog Is Nothing Then Return
                                           timer.Stop()
                                           dialog.Title = "Pricing"
                                           dialog.DialogResult = DialogResult.OK
                                       End Sub
                timer.Start()
                ' The insert command is given the Topics type, and the new item lands under the
                ' selected Intro.
                outline.Commands("insert").Execute(doc.DataItemInfo.DataTypes("Topics"))
                Assert.Equal("Plan Body(Intro(Pricing),Market,Company)", Titles(tree.Nodes))
                Dim pricing As TreeNode = body().Nodes(0).Nodes(0)
                Assert.True(CType(CType(pricing, IOutlineNode).GetDataItem, PlanItem).IsUserAdded)

                ' Nodes(1) is Market. The rename changes only the title, so the item is still
                ' found under its ID "Market".
                outline.RenameItem(body().Nodes(1), "Competition")
                Assert.Equal("Competition", CType(model.Data.DataGroups("Topics")("Market"), PlanItem).Title)

                outline.SelectItem(body().Nodes(1))
                ' Market moves above Intro. The relationship node's first child then has Market's
                ' LongID, "Topics/Market": group, slash, ID.
                outline.MoveUp()
                Assert.Equal("Plan Body(Competition,Intro(Pricing),Company)", Titles(tree.Nodes))
                Assert.Equal("Topics/Market", main.ItemByLongID("Sections/PlanBody").Nodes(0).LongID)

                outline.SelectItem(body().Nodes(2))
                Assert.True(outline.CanDemote())
                ' Company goes into its previous sibling, Intro, after Pricing. The selection
                ' stays on Company, as GetCurrentItemTitle shows, and Promote puts it back after
                ' Intro.
                outline.Demote()
                Assert.Equal("Plan Body(Competition,Intro(Pricing,Company))", Titles(tree.Nodes))
                Assert.Equal("Company", outline.GetCurrentItemTitle())
                outline.Promote()
                Assert.Equal("Plan Body(Competition,Intro(Pricing),Company)", Titles(tree.Nodes))

                outline.SelectItem(body().Nodes(1))
                ' Intro's previous sibling is now the topic Competition, which cannot hold items,
                ' so Intro takes no demotion.
                Assert.False(outline.CanDemote())
                outline.SelectItem(body().Nodes(1).Nodes(0))
                ' Deleting Pricing, Intro's only child, leaves Intro childless, so Titles prints
                ' it bare.
                outline.Delete()
                Assert.Equal("Plan Body(Competition,Intro,Company)", Titles(tree.Nodes))
            End Using
        Finally
            File.Delete(path)
        End Try
    End Sub

    ' A plan whose outline holds no items yet is shown as an empty tree.
    <Fact>
    Public Sub PlanWithAnEmptyOutlineShowsAnEmptyTree()
        Dim path As String = IO.Path.GetTempFileName()
        Try
            ' Everything from <RelationshipGroups> to the end is swapped for an empty Main
            ' relationships element. The sections and the topic still exist in the data, but none
            ' is in the outline.
            File.WriteAllText(path, PlanXml.Replace(PlanXml.Substring(PlanXml.IndexOf("<RelationshipGroups>")), "<RelationshipGroups><Relationships ID=""Main""/></RelationshipGroups></FenbeTix>"))
            Dim doc As PlanDocument = OpenPlan(path)
            Using form As New Form, outline As New DocumentOutline
                form.Controls.Add(outline)
                form.Show()
                outline.Document = doc
                Assert.Equal(0, outline.Controls.OfType(Of TreeView).Single.Nodes.Count)
            End Using
        Finally
            File.Delete(path)
        End Try
    End Sub

End Class
