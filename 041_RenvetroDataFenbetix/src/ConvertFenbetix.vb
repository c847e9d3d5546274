Imports System.Xml
Imports System.IO
Imports System.Collections.ObjectModel

''' <summary>
''' Streams an XML document node by node from Reader to Writer. Element and attribute names are
''' renamed through lookup tables, and elements in the remove table are dropped together with their
''' content. Names missing from the tables pass through unchanged.
''' </summary>
Public Class ConvertFenbetix

    Private _reader As XmlReader
    Private _writer As XmlWriter

    Private _sourceFile As String
    Private _targetFile As String

    ''' <summary>
    ''' Only the keys are used, matched against an element's local name. The Dictionary comparer is
    ''' case-sensitive, so "AppData" would not be removed.
    ''' </summary>
    Private Sub InitRemoveNodes()
        _removeTheseNodes.Add("appdata", "appdata")
    End Sub
    ''' <summary>
    ''' Dictionary.Add throws on a duplicate key, so each old name may appear only once. Keys are
    ''' case-sensitive, which is why "otherProperties" and "otherproperties" are separate entries.
    ''' Several old names may share one new name, as planstringitem and topicitem both do.
    ''' </summary>
    Private Sub InitNewElementNames()
        ' converting these to upperCamelCase
        _mapElementNames.Add("fenbetix", "FenbeTix")
        _mapElementNames.Add("createdate", "CreateDate")

        _mapElementNames.Add("setting", "Setting")

        _mapElementNames.Add("isModified", "IsModified")
        _mapElementNames.Add("isDone", "IsDone")

        _mapElementNames.Add("qualifiers", "Qualifiers")

        _mapElementNames.Add("relationships", "Relationships")
        _mapElementNames.Add("relationNode", "RelationNode")

        _mapElementNames.Add("id", "ID")
        _mapElementNames.Add("prop", "Prop")
        _mapElementNames.Add("name", "Name")

        _mapElementNames.Add("product", "Product")
        _mapElementNames.Add("version", "Version")

        _mapElementNames.Add("trigger", "Trigger")
        _mapElementNames.Add("rule", "Rule")

        _mapElementNames.Add("type", "Type")

        _mapElementNames.Add("otherProperties", "OtherProperties")

        _mapElementNames.Add("blobs", "Blobs")
        _mapElementNames.Add("blobitem", "BlobItem")

        _mapElementNames.Add("extension", "Extension")
        _mapElementNames.Add("data", "Data")

        _mapElementNames.Add("chartitem", "ChartItem")

        ' This is only the starting value. MapElementName rewrites it whenever a strategypyramids
        ' or organizationalcharts element is read.
        _mapElementNames.Add("treechartitem", "OrgChartItem")

        _mapElementNames.Add("planstringitem", "TopicItem")
        ' The first value element after each planstringitem is renamed through the "text" entry
        ' instead; see MapElementName.
        _mapElementNames.Add("value", "Value")
        _mapElementNames.Add("title", "Title")
        _mapElementNames.Add("notes", "Notes")
        _mapElementNames.Add("lastmodified", "LastModified")
        _mapElementNames.Add("lastmodifiedDateTime", "LastModifiedDateTime")
        _mapElementNames.Add("lastmodifiedby", "LastModifiedBy")
        _mapElementNames.Add("lastsavedid", "LastSavedID")

        _mapElementNames.Add("parentid", "ParentID")
        _mapElementNames.Add("order", "Order")
        _mapElementNames.Add("parentchild", "ParentChild")

        _mapElementNames.Add("tableitem", "TableItem")
        _mapElementNames.Add("tableblocks", "TableBlocks")
        _mapElementNames.Add("block", "Block")
        _mapElementNames.Add("r", "Row")
        _mapElementNames.Add("c", "C")

        _mapElementNames.Add("textitem", "TextItem")
        _mapElementNames.Add("text", "Text")

        _mapElementNames.Add("topicitem", "TopicItem")

        _mapElementNames.Add("plansettings", "PlanSettings")
        _mapElementNames.Add("othersettings", "OtherSettings")
        _mapElementNames.Add("planinfo", "PlanInfo")

        _mapElementNames.Add("topicsettings", "TopicSettings")
        _mapElementNames.Add("tablesettings", "TableSettings")
        _mapElementNames.Add("chartsettings", "ChartSettings")
        _mapElementNames.Add("printsettings", "PrintSettings")
        _mapElementNames.Add("desktopsettings", "DesktopSettings")

        _mapElementNames.Add("miscellaneous", "Miscellaneous")
        _mapElementNames.Add("orgchartsettings", "OrgChartSettings")
        _mapElementNames.Add("pyramidsettings", "PyramidSettings")
        _mapElementNames.Add("relationshipGroups", "RelationshipGroups")

        _mapElementNames.Add("customtitle", "VB6CustomTitle")
        _mapElementNames.Add("useradded", "VB6UserAdded")
        _mapElementNames.Add("pagebreak", "VB6PageBreak")
        _mapElementNames.Add("importcomponent", "ImportComponent")
        _mapElementNames.Add("deleted", "Deleted")
        _mapElementNames.Add("views", "Views")

        _mapElementNames.Add("groupid", "GroupID")

        _mapElementNames.Add("defaultformat", "DefaultFormat")
        _mapElementNames.Add("publishstyle", "VB6PublishStyle")
        _mapElementNames.Add("printrange", "PrintRange")
        _mapElementNames.Add("coverpage", "CoverPages")
        _mapElementNames.Add("legalpage", "LegalPages")
        _mapElementNames.Add("otherproperties", "OtherProperties")
        _mapElementNames.Add("topics", "Topics")
        _mapElementNames.Add("tables", "Tables")
        _mapElementNames.Add("charts", "Charts")
        _mapElementNames.Add("organizationalcharts", "OrganizationalCharts")
        _mapElementNames.Add("miscplanelements", "MiscPlanElements")
        _mapElementNames.Add("tableofcontents", "TableOfContents")
        _mapElementNames.Add("appendix", "Appendix")
        _mapElementNames.Add("strategypyramids", "StrategyPyramids")

        _mapElementNames.Add("initdata", "InitData")

        _mapElementNames.Add("chapters", "Chapters")
        _mapElementNames.Add("styles", "Styles")
        _mapElementNames.Add("style", "Style")
        _mapElementNames.Add("alignment", "Alignment")
        _mapElementNames.Add("protection", "Protection")
        _mapElementNames.Add("number", "Number") 'fake style element

        _mapElementNames.Add("border", "Border")
        _mapElementNames.Add("pattern", "Pattern")

        _mapElementNames.Add("columns", "Columns")
        _mapElementNames.Add("col", "Column")

        _mapElementNames.Add("publishstyleAppendix", "PublishStyleAppendix")
        _mapElementNames.Add("font", "Font")

    End Sub
    ''' <summary>
    ''' Attributes are looked up by their qualified name (reader.Name), not their local name. So
    ''' "x:id" is not mapped, although "id" is.
    ''' </summary>
    Private Sub InitNewAttributeNames()
        ' converting these to upperCamelCase
        _mapAttributeNames.Add("id", "ID")

        _mapAttributeNames.Add("type", "Type")
        _mapAttributeNames.Add("parentid", "ParentID")
        _mapAttributeNames.Add("order", "Order")
        _mapAttributeNames.Add("level", "Level")

        _mapAttributeNames.Add("name", "Name")

        _mapAttributeNames.Add("qualify", "Qualify")
        _mapAttributeNames.Add("val", "Val")

        _mapAttributeNames.Add("startrow", "StartRow")
        _mapAttributeNames.Add("startcol", "StartCol")
        _mapAttributeNames.Add("height", "Height")

        _mapAttributeNames.Add("product", "Product")
        _mapAttributeNames.Add("ver", "Ver") 'changed <ver> to <Version> in Planview code

        _mapAttributeNames.Add("left", "Left") 'not yet in code but coming.
        _mapAttributeNames.Add("right", "Right") 'not yet in code but coming.
        _mapAttributeNames.Add("top", "Top") 'not yet in code but coming.
        _mapAttributeNames.Add("bottom", "Bottom") 'not yet in code but coming.

        _mapAttributeNames.Add("fill", "Fill") 'not yet in code but coming.

        _mapAttributeNames.Add("crbackground", "CrBackground") 'not yet in code but coming.
        _mapAttributeNames.Add("crforeground", "CrForeground") 'not yet in code but coming.

        _mapAttributeNames.Add("key", "Key")
        _mapAttributeNames.Add("width", "VB6Width")
        _mapAttributeNames.Add("style", "VB6Style")

        _mapAttributeNames.Add("styleid", "StyleID")

        _mapAttributeNames.Add("size", "Size")
        _mapAttributeNames.Add("color", "Color")
        _mapAttributeNames.Add("bold", "Bold")
        _mapAttributeNames.Add("italic", "Italic")

        _mapAttributeNames.Add("horizontal", "Horizontal")
        _mapAttributeNames.Add("format", "Format")
        _mapAttributeNames.Add("vertical", "Vertical")
        _mapAttributeNames.Add("wordwrap", "Wordwrap")
        _mapAttributeNames.Add("locked", "Locked")
        _mapAttributeNames.Add("hidden", "Hidden")

    End Sub

    ''' <summary>
    ''' Every node the reader returns is handed to WriteNode. The writer is flushed at the end, but
    ''' neither reader nor writer is closed here.
    ''' </summary>
    Private Sub ConvertSub()
        ' avoid code duplication by putting conversion here.
        While Reader.Read()
            WriteNode(Reader, Writer)
        End While
        Writer.Flush()
    End Sub
    ''' <summary>
    ''' Output is indented. The created reader and writer remain in the Reader and Writer properties
    ''' and are not closed by this method.
    ''' </summary>
    Public Sub Go(ByVal sourceFile As String, ByVal targetFile As String)
        Me._sourceFile = sourceFile
        Me._targetFile = targetFile

        Reader = System.Xml.XmlReader.Create(_sourceFile)
        Dim xs As New XmlWriterSettings
        xs.Indent = True

        Writer = XmlWriter.Create(_targetFile, xs)
        ConvertSub()
    End Sub
    ''' <summary>
    ''' The caller supplies and owns both reader and writer.
    ''' </summary>
    Public Sub Go(ByVal reader As System.Xml.XmlReader, ByVal writer As System.Xml.XmlWriter)
        Me.Reader = reader
        Me.Writer = writer
        ConvertSub()
    End Sub
    ''' <summary>
    ''' Returns a MemoryStream holding the converted document, positioned at 0. Any exception during
    ''' conversion returns Nothing. This writer uses default settings, so output is not indented,
    ''' unlike the file overload.
    ''' </summary>
    Public Function Go(ByRef inputStream As System.IO.Stream) As System.IO.Stream
        Dim outputStream As System.IO.Stream
        Try
            Reader = System.Xml.XmlReader.Create(inputStream)
            outputStream = New System.IO.MemoryStream(1024)
            outputStream.Flush()
            outputStream.Position = 0
            Writer = System.Xml.XmlWriter.Create(outputStream)
            ConvertSub()
            ' ConvertSub flushes the writer into the stream, so after this rewind a caller reads
            ' the whole result from the start.
            outputStream.Position = 0
            Return outputStream
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Public Property Reader As XmlReader
        Get
            Return _reader
        End Get
        Set(value As XmlReader)
            _reader = value
        End Set
    End Property
    Public Property Writer As XmlWriter
        Get
            Return _writer
        End Get
        Set(value As XmlWriter)
            _writer = value
        End Set
    End Property

    ' Both whitespace and significant whitespace will be written to the output.
    ' Elements listed in the remove filter are skipped together with their content.
    ' This method also writes the attributes of the element.
    ' An empty element gets its end element written right away; other end elements
    ' are written in full.
    ' Processing instructions (xml declaration), comments, document type, CDATA,
    ' and entity references are also written to the output, if found.
    Private Sub WriteNode(ByVal reader As XmlReader, ByVal writer As XmlWriter)

        If reader Is Nothing Then
            Throw New ArgumentNullException("reader")
        End If
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        Select Case reader.NodeType

            Case XmlNodeType.Element
                ' Skip moves the reader past the element's end tag. That way no start tag is
                ' written and no matching EndElement ever reaches this method. Skip leaves the
                ' reader on the next node, which is written here unless it is whitespace; the
                ' caller's Read then moves on past it.
                If _removeTheseNodes.ContainsKey(reader.LocalName) Then
                    ' add remove filter to element writer
                    reader.Skip()
                    If reader.NodeType <> XmlNodeType.Whitespace AndAlso reader.NodeType <> XmlNodeType.SignificantWhitespace Then
                        WriteNode(reader, writer)
                    End If
                Else
                    ' Prefix and namespace are kept; only the local name is mapped.
                    writer.WriteStartElement(reader.Prefix, MapElementName(reader.LocalName), reader.NamespaceURI)
                    Me.WriteAttributes(reader, writer)
                    ' An empty element such as <a/> produces no EndElement node from the reader.
                    ' It must be closed here, or following nodes would nest inside it.
                    If reader.IsEmptyElement Then
                        writer.WriteEndElement()
                    End If
                End If
            Case XmlNodeType.Text
                writer.WriteString(reader.Value)
            Case XmlNodeType.Whitespace, XmlNodeType.SignificantWhitespace
                writer.WriteWhitespace(reader.Value)
            Case XmlNodeType.CDATA
                writer.WriteCData(reader.Value)
            Case XmlNodeType.EntityReference
                writer.WriteEntityRef(reader.Name)
            Case XmlNodeType.ProcessingInstruction, XmlNodeType.XmlDeclaration
                writer.WriteProcessingInstruction(reader.Name, reader.Value)
            Case XmlNodeType.DocumentType
                ' For a DocumentType node the reader exposes the public and system ids as the
                ' PUBLIC and SYSTEM attributes, and Value holds the internal subset.
                writer.WriteDocType(reader.Name, reader.GetAttribute("PUBLIC"), reader.GetAttribute("SYSTEM"), reader.Value)
            Case XmlNodeType.Comment
                writer.WriteComment(reader.Value)
            Case XmlNodeType.EndElement
                ' Writes an explicit </Name> tag, so <a></a> in the source is not collapsed to
                ' <a/>.
                writer.WriteFullEndElement()
        End Select
    End Sub

    ' Writes attributes to the output.
    ' Uses MoveToNextAttribute to iterate thru the attributes collection.
    ' Element attributes will be written to the output.
    ' Namespace declarations will be written to the output.
    Private Sub WriteAttributes(ByVal reader As XmlReader, ByVal writer As XmlWriter)
        If (reader.HasAttributes) Then

            While (reader.MoveToNextAttribute())
                ' Once an xmlns:dt or dt:dt attribute is reached, it and every attribute after it
                ' are copied with their original names, and the loop ends. Attributes placed after
                ' it are therefore never renamed. True also copies default attributes.
                If (reader.Name = "xmlns:dt" Or reader.Name = "dt:dt") Then
                    writer.WriteAttributes(reader, True)
                    Exit While
                End If
                writer.WriteStartAttribute(MapAttributeName(reader.Name))
                writer.WriteString(reader.Value)
                writer.WriteEndAttribute()
            End While

            ' Return the pointer (reader) back to the element node.
            reader.MoveToElement()
        End If
    End Sub

    ' Takes the name and returns the name that you wish
    ' to map to.
    Public Function MapElementName(ByVal name As String) As String
        ' The following are the names by which FenbeTixModel expects things to be referred.
        ' This replaces lots of 'new' reader written specifically to cut out the <appdata> node.
        ' the removeTheseNodes filtering element writer takes care of that now.
        If _mapElementNames.ContainsKey(name) Then
            ' This mapping holds state that carries across calls and across Go runs on the same
            ' instance. Example: planstringitem, value, value maps to TopicItem, Text, Value,
            ' because the flag clears after the first value. Likewise, treechartitem maps to
            ' StrategyPyramidItem after a strategypyramids element, until an organizationalcharts
            ' element switches it back.
            Select Case name
                Case "value"
                    If Me.convertValueElementTotextElementKludge Then
                        name = "text"
                        convertValueElementTotextElementKludge = False
                    End If
                Case "planstringitem"
                    Me.convertValueElementTotextElementKludge = True
                Case "strategypyramids"
                    _mapElementNames("treechartitem") = "StrategyPyramidItem"
                Case "organizationalcharts"
                    _mapElementNames("treechartitem") = "OrgChartItem"
                Case Else
                    'do nothing
            End Select
            ' The name may have been changed to "text" above. That is itself a key, so this lookup
            ' cannot miss.
            Return _mapElementNames.Item(name)
        Else
            Return name
        End If
    End Function

    ' Takes the name and returns the name that you wish
    ' to map to.
    Public Function MapAttributeName(ByVal name As String) As String
        ' The following are the names by which FenbeTixModel expects things to be referred.
        If _mapAttributeNames.ContainsKey(name) Then
            Return _mapAttributeNames.Item(name)
        Else
            Return name
        End If
    End Function

    ''' <summary>
    ''' All three tables use the default case-sensitive ordinal comparer.
    ''' </summary>
    Private _mapElementNames As New Dictionary(Of String, String)
    Private _mapAttributeNames As New Dictionary(Of String, String)
    Private _removeTheseNodes As New Dictionary(Of String, String)
    Private treeChartItemName As String = "OrgChartItem"
    ''' <summary>
    ''' Set by planstringitem and cleared by the next value element.
    ''' </summary>
    Private convertValueElementTotextElementKludge As Boolean = False

    ''' <summary>
    ''' Any failure while filling the tables, such as a duplicate key, is rethrown as a plain
    ''' Exception with the message "constructor error". The original exception is not attached as
    ''' InnerException.
    ''' </summary>
    Public Sub New()
        Try
            Me.InitRemoveNodes()
            Me.InitNewElementNames()
            Me.InitNewAttributeNames()
        Catch e As Exception
            Throw New Exception("constructor error")
        End Try
    End Sub

End Class
