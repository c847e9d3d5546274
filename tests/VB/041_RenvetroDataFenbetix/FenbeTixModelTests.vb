Imports System.IO
Imports System.Xml
Imports Renvetro.Data
Imports Renvetro.Data.Fenbetix
Imports Xunit

Public Class FenbeTixModelTests

    Private Const PlanXml As String = _
        "<FenbeTix Ver=""10.0.0""><DataGroups>" & _
        "<Sections ID=""Sections""><SectionItem ID=""PlanBody""><Title>Plan Body</Title></SectionItem></Sections>" & _
        "<Topics ID=""Topics""><TopicItem ID=""Market""><Title>Market</Title><Text>&lt;P&gt;Old&lt;/P&gt;</Text></TopicItem></Topics>" & _
        "<Tables ID=""Tables""><TableItem ID=""Sales""><Title>Sales</Title><TableBlocks><Block ID=""SalesBlock""/></TableBlocks></TableItem></Tables>" & _
        "</DataGroups><SettingGroups>" & _
        "<PlanSettings ID=""PlanSettings""><Setting ID=""StartingYear""><Value Type=""System.Int32"">2026</Value></Setting></PlanSettings>" & _
        "<TableSettings ID=""TableSettings""/><PlanInfo ID=""PlanInfo""/></SettingGroups>" & _
        "<RelationshipGroups><Relationships ID=""Main""><RelationNode ID=""Sections/PlanBody"">" & _
        "<RelationNode ID=""Topics/Market""/><RelationNode ID=""Tables/Sales""/></RelationNode></Relationships></RelationshipGroups></FenbeTix>"

    ' A plain XML plan is opened into items, settings and outline; a topic, a setting and a
    ' table block changed and saved are in the file when it is opened again.
    <Fact>
    Public Sub PlainPlanIsOpenedEditedSavedAndReadBack()
        Dim path As String = IO.Path.GetTempFileName()
        Try
            File.WriteAllText(path, PlanXml)
            Dim model As New FenbeTixModel
            Assert.IsType(Of FenbetixXMLDocument)(model.OpenDocument(path))
            Dim body As IOutlineNode = model.OutlineGroups("Main")("PlanBody")
            Assert.Equal("Plan Body", body.Title)
            Assert.Equal("Market", body.Nodes(0).Title)

            Dim topic As TopicItem = CType(model.Data.DataGroups("Topics")("Market"), TopicItem)
            Assert.Equal("<P>Old</P>", topic.Text)
            topic.Text = "<P>New</P>"
            topic.Save()
            Dim year As SettingItem = model.Data.SettingGroups("PlanSettings")("StartingYear")
            year.Value = 2027
            year.Save()
            ' A block saved on its own is kept through the table that holds it.
            Dim table As TableItem = CType(model.Data.DataGroups("Tables")("Sales"), TableItem)
            table.Tableblocks("SalesBlock").Value = "42"
            table.Tableblocks("SalesBlock").Save()
            ' An outline change is written into the plan when it is saved.
            model.Data.RelationshipGroups("Main").Add("TOC", "TOCSections")
            model.Save()

            Dim reopened As New FenbeTixModel
            reopened.OpenDocument(path)
            Assert.Equal("<P>New</P>", CType(reopened.Data.DataGroups("Topics")("Market"), TopicItem).Text)
            Assert.Equal(2027, reopened.Data.SettingGroups("PlanSettings")("StartingYear").Value)
            Dim savedTable As TableItem = CType(reopened.Data.DataGroups("Tables")("Sales"), TableItem)
            Assert.Equal("42", savedTable.Tableblocks("SalesBlock").Rows(0).Cells(0).Value)
            Assert.IsType(Of TOCSectionItem)(reopened.OutlineGroups("Main")("TOC").GetDataItem())
        Finally
            File.Delete(path)
        End Try
    End Sub

    Private Const LegacyPlanXml As String = _
        "<fenbetix product=""BPP"" ver=""9.0""><appdata><x/></appdata>" & _
        "<plansettings><setting id=""StartingYear""><type>3</type><value>2005</value></setting></plansettings>" & _
        "<topics><planstringitem id=""Market""><title>Market</title><qualifiers/><value>&lt;P&gt;Old plan&lt;/P&gt;</value></planstringitem></topics>" & _
        "<relationships><parentchild id=""Market"" parentid="""" type=""topic"" order=""1""/></relationships></fenbetix>"

    ' An old lower-case plan is converted on open, read like a current one, and still opens
    ' with its settings and outline after it is saved.
    <Fact>
    Public Sub LowerCasePlanIsConvertedOnOpenAndReopensAfterSave()
        Dim path As String = IO.Path.GetTempFileName()
        Try
            File.WriteAllText(path, LegacyPlanXml)
            Dim model As New FenbeTixModel
            Dim doc As IDocument = model.OpenDocument(path)
            Assert.Equal("BPP", doc.Product)
            Assert.Null(CType(doc.Document, XmlDocument).SelectSingleNode("//appdata"))
            Assert.Equal("<P>Old plan</P>", CType(model.Data.DataGroups("Topics")("Market"), TopicItem).Text)
            model.Save()

            Dim reopened As New FenbeTixModel
            reopened.OpenDocument(path)
            Assert.Equal(2005, reopened.Data.SettingGroups("PlanSettings")("StartingYear").Value)
            ' The flat parent/child rows became the outline under the fixed top nodes.
            Assert.Equal("Market", reopened.OutlineGroups("Main")("PlanBody").Nodes(0).Title)
        Finally
            File.Delete(path)
        End Try
    End Sub

    ' A Document style set on the topic settings replaces that one style in the plan's style
    ' collection; the other styles stay.
    <Fact>
    Public Sub DocumentStyleSetKeepsTheOtherStyles()
        Dim wrapper As New TopicSettingsWrapper(New SettingItemCollection(Of SettingItem))
        Dim style As New Renvetro.Data.Styles.StyleItem("Document", "Arial", "12", False, False)
        wrapper.DefaultDocumentStyle = style
        Assert.Same(style, wrapper.DocumentStyles("Document"))
        Assert.True(wrapper.DocumentStyles.Contains("H1"))
    End Sub

    ' The topics' default font setting is the one that holds the Document style's font.
    <Fact>
    Public Sub DefaultFontSettingHoldsTheDocumentFont()
        Dim wrapper As New TopicSettingsWrapper(New SettingItemCollection(Of SettingItem))
        Dim setting As SettingItem = wrapper.GetDefaultFontSettings()("DefaultFont")
        Assert.Equal(wrapper.DefaultFont.Name, CType(setting.Value, Renvetro.Data.Styles.StyleCollection)("Document").Font.Name)
    End Sub

    ' An old plan's appdata element directly followed by the next element is dropped on its own.
    <Fact>
    Public Sub AppDataFollowedDirectlyByAnElementKeepsThatElement()
        Dim source As Stream = New MemoryStream(Text.Encoding.UTF8.GetBytes("<fenbetix><appdata><x/></appdata><topics/></fenbetix>"))
        Dim converted As New XmlDocument
        converted.Load(New ConvertFenbetix().Go(source))
        Assert.Null(converted.SelectSingleNode("//appdata"))
        Assert.NotNull(converted.SelectSingleNode("/FenbeTix/Topics"))
    End Sub

End Class
