' FormulaResets is a collection of FormulaResetItem entries, each pairing a target range with the
' range its formulas are reset from, and it round-trips them through XmlSerializer. Its string
' form drops the XML declaration line, and each Deserialize overload funnels into the stream
' version, which appends the parsed items to those already held. FormulaResetItem also has its own
' single-element XML form, written and read by attribute.
Imports System.Xml
Imports System.IO
Imports System.Xml.Serialization

Namespace Definitions

#Region "Formula Resets classes"
    <XmlRoot("FormulaResets")> _
    Public Class FormulaResets
        Inherits System.Collections.ObjectModel.Collection(Of FormulaResetItem)

        <XmlArrayItem("FormulaResetItem")> _
        Default Public Overloads ReadOnly Property Item(ByVal index As Integer) As FormulaResetItem
            Get
                Return MyBase.Item(index)
            End Get
        End Property

        Public Overridable Sub Serialize(ByRef stream As Stream)
            Dim xs As XmlSerializer = New XmlSerializer(Me.GetType)
            Dim xn As XmlSerializerNamespaces = New XmlSerializerNamespaces
            ' An empty prefix-to-namespace mapping keeps the xsi and xsd namespace declarations
            ' off the root element.
            xn.Add("", "")
            xs.Serialize(stream, Me, xn)
        End Sub

        Public Overridable Function Serialize() As String
            ' 1024 is only an initial capacity; the stream grows as the serializer writes.
            Dim xmlStream As Stream = New MemoryStream(1024)
            Me.Serialize(xmlStream)
            xmlStream.Flush()
            xmlStream.Position = 0

            Dim x As New StreamReader(xmlStream)
            Dim firstLine As String = x.ReadLine
            Dim restOfData As String = x.ReadToEnd
            ' With output "<?xml ...?>" followed by "<FormulaResets>...", only the second part is
            ' returned; when there is no declaration, the two pieces are joined without the line
            ' break that ReadLine consumed.
            If firstLine.StartsWith("<?xml version=") = False Then
                Return firstLine & restOfData
            Else
                ' If everything sat on the declaration line, that line is returned with the
                ' declaration included.
                If restOfData.Length = 0 Then
                    Return firstLine
                Else
                    Return restOfData
                End If
            End If
        End Function

        Public Overridable Sub Deserialize(ByVal stream As Stream)
            Dim xs As XmlSerializer = New XmlSerializer(Me.GetType)
            ' Items are read into a separate instance and then added here, so earlier items are
            ' kept and duplicates are not filtered.
            Dim items As FormulaResets = xs.Deserialize(stream)
            'This reduces duplication 
            For Each item As FormulaResetItem In items
                Me.Add(item)
            Next
        End Sub

        Public Sub Deserialize(ByVal serializedData As String)
            Dim ms As New MemoryStream(serializedData.Length)
            Dim sw As New StreamWriter(ms)

            sw.Write(serializedData)
            sw.Flush()

            sw.BaseStream.Position = 0
            Me.Deserialize(sw.BaseStream)
            ' Closing the writer also closes the memory stream, after deserialization has
            ' finished.
            sw.Close()
        End Sub

        Public Sub Deserialize(ByVal xmlElement As XmlElement)
            ' OuterXml includes the element itself, so the element passed in must be the
            ' FormulaResets root.
            Me.Deserialize(xmlElement.OuterXml)
        End Sub
    End Class
#End Region

#Region "Formula Resets Item class"
    <XmlRoot("FormulaResetItem")> _
    Public Class FormulaResetItem

        Sub New()

        End Sub

        Public Sub New(ByVal targetRange As String, ByVal formulaResetRange As String)
            Me.TargetRange = targetRange
            Me.FormulaResetRange = formulaResetRange
        End Sub

        <XmlAttribute("TargetRange")> _
        Public TargetRange As String

        <XmlAttribute("FormulaResetRange")> _
        Public FormulaResetRange As String

        Public Sub Deserialize(ByVal SerialData As String)
            Dim xmlDoc As New XmlDocument
            ' With no resolver, external DTDs or entities referenced by the input are not fetched.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(SerialData)

            ' A missing attribute leaves the current field value unchanged.
            If xmlDoc.DocumentElement IsNot Nothing Then
                If xmlDoc.DocumentElement.HasAttribute("TargetRange") Then
                    Me.TargetRange = xmlDoc.DocumentElement.GetAttribute("TargetRange")
                End If
                If xmlDoc.DocumentElement.HasAttribute("FormulaResetRange") Then
                    Me.FormulaResetRange = xmlDoc.DocumentElement.GetAttribute("FormulaResetRange")
                End If
            End If
            xmlDoc = Nothing
        End Sub

        Public Function Serialize() As String
            ' Escaping the values keeps quotes, ampersands and angle brackets inside range text
            ' from breaking the attribute syntax.
            Return ("<FormulaResetItem TargetRange=" & Chr(34) & System.Security.SecurityElement.Escape(TargetRange) & Chr(34) & _
                   " FormulaResetRange=" & Chr(34) & System.Security.SecurityElement.Escape(FormulaResetRange) & Chr(34) & "/>")
        End Function
    End Class
#End Region

End Namespace
