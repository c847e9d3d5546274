Imports System.IO
Imports System.Xml
Imports Renvetro.Xamlish
Imports Xunit

Public Class XamlishTests

    ' Element names are looked up in this library, the markup services and the framework.
    Private Shared Function NewFactory() As TypeFactory
        Return New TypeFactory(GetType(Renvetro.Xamlish.Services.Font).Assembly, GetType(ArrayList).Assembly, _
            GetType(System.Windows.Forms.Control).Assembly)
    End Function

    Private Shared Function Read(ByVal markup As String) As Object
        Return NewFactory().GetObject(XmlReader.Create(New StringReader(markup)))
    End Function

    ' Resource markup is read into objects through the markup services, and written back in
    ' the form the services read again.
    <Fact>
    Public Sub MarkupIsReadIntoObjectsAndWrittenBack()
        Dim list As ArrayList = CType(Read("<ArrayList><Font Name=""Tahoma"" Size=""9""/>" & _
            "<Size Width=""3"" Height=""4""/><Null/><AddListToList><StringArray>a,b</StringArray></AddListToList></ArrayList>"), ArrayList)

        Dim font As System.Drawing.Font = CType(list(0), System.Drawing.Font)
        Assert.Equal(9.0F, font.Size)
        Assert.Equal(New System.Drawing.Size(3, 4), list(1))
        ' Null adds nothing, and the binding puts its flattened items into the list.
        Assert.Equal(New Object() {"a", "b"}, list.GetRange(2, 2).ToArray)
        Assert.Equal(4, list.Count)

        Dim text As New StringWriter
        Using writer As XmlWriter = XmlWriter.Create(text, New XmlWriterSettings With {.OmitXmlDeclaration = True})
            Call New MasterWriter().WriteObject(list, writer)
        End Using
        Assert.Equal("<ArrayList><Font Name=""" & font.FontFamily.Name & """ Size=""9"" /><Size Width=""3"" Height=""4"" />" & _
            "<Item>a</Item><Item>b</Item></ArrayList>", text.ToString)

        list.RemoveRange(2, 2)
        text = New StringWriter
        Using writer As XmlWriter = XmlWriter.Create(text, New XmlWriterSettings With {.OmitXmlDeclaration = True})
            Call New MasterWriter().WriteObject(list, writer)
        End Using
        Dim again As ArrayList = CType(Read(text.ToString), ArrayList)
        Assert.Equal(font.FontFamily.Name, CType(again(0), System.Drawing.Font).FontFamily.Name)
        Assert.Equal(list(1), again(1))
    End Sub

    ' Property elements set members of the root, child controls are added to it, and attribute
    ' values are converted to the member's type (booleans and enums as numbers).
    <Fact>
    Public Sub PropertyElementsAndChildControlsBuildAControl()
        Dim panel As System.Windows.Forms.Panel = CType(Read("<Panel Name=""Main"" Visible=""0"" Dock=""5"" TabIndex=""3"">" & _
            "<Panel.Size><Size Width=""200"" Height=""100""/></Panel.Size>" & _
            "<Panel.Tag><StringArray>x,y</StringArray></Panel.Tag>" & _
            "<Label Text=""Hello""><Label.Font><Font Size=""12""/></Label.Font></Label></Panel>"), System.Windows.Forms.Panel)

        Assert.Equal("Main", panel.Name)
        Assert.Equal(System.Windows.Forms.DockStyle.Fill, panel.Dock)
        Assert.Equal(3, panel.TabIndex)
        Assert.Equal(New System.Drawing.Size(200, 100), panel.Size)
        Assert.Equal(New String() {"x", "y"}, panel.Tag)
        Dim label As Renvetro.Xamlish.Services.Label = Assert.IsType(Of Renvetro.Xamlish.Services.Label)(panel.Controls(0))
        Assert.Equal("Hello", label.Text)
        Assert.Equal(12.0F, label.Font.Size)
    End Sub

    ' A dictionary entry is written as its value's element with the key on it, and read back.
    <Fact>
    Public Sub DictionaryIsWrittenAndReadBack()
        Dim text As New StringWriter
        Using writer As XmlWriter = XmlWriter.Create(text, New XmlWriterSettings With {.OmitXmlDeclaration = True})
            Call New MasterWriter().WriteObject(New Hashtable From {{"a", New System.Drawing.Size(3, 4)}}, writer)
        End Using
        Assert.Equal("<Hashtable><Size Key=""a"" Width=""3"" Height=""4"" /></Hashtable>", text.ToString)
        Assert.Equal(New System.Drawing.Size(3, 4), CType(Read(text.ToString), Hashtable)("a"))
    End Sub

    ' A dictionary entry may give its key and its value as child elements.
    <Fact>
    Public Sub DictionaryEntriesWithKeyAndValueChildren()
        Dim table As Hashtable = CType(Read("<Hashtable><Item><Key>b</Key><Value>x</Value></Item>" & _
            "<Item><Key>c</Key><Value>y</Value></Item></Hashtable>"), Hashtable)
        Assert.Equal("x", table("b"))
        Assert.Equal("y", table("c"))
    End Sub

    ' An unknown attribute is passed over; an unknown property element is an error.
    <Fact>
    Public Sub UnknownMembers()
        Dim paths As Object = Read("<CombinePaths Path1=""http://host/"" Path2=""/help"" Colour=""red""/>")
        Assert.Equal("http://host/help", paths)
        Assert.Throws(Of ReflectionHelper.MemberNotFoundException)(Function() Read("<CombinePaths><CombinePaths.Colour>red</CombinePaths.Colour></CombinePaths>"))
    End Sub

End Class
