' Holds one company's details and reads and writes them as child elements of a Company element.
' ReadXml dispatches on each child's name, so element order does not matter. Unknown elements are
' skipped, and repeated location, industry and stage elements are appended to lists. WriteXml
' emits every field in a fixed order, so a written record reads back with the same values.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Globalization

Public Class Company
	Implements IXmlSerializable

    ''' <summary>
    ''' Serves as the key in Companies, so it should be set before the company is added there.
    ''' </summary>
    Public ID As Integer

    Public companyname, organizationtype As String
    Public mininvestment As Integer
    ''' <summary>
    ''' Keeps this default when the maxinvestment element is absent, so a company without one covers
    ''' nearly any upper amount in SearchByNeeds.
    ''' </summary>
    Public maxinvestment As Integer = 1000000000
    Public description As String
    Public updated As Date
    '// Full Street Address
    Public streetaddress, streetaddress2 As String
    Public city As String = String.Empty
    Public state As String = String.Empty
    Public zip, phone, fax, email, webaddress As String
    ''' <summary>
    ''' The lists are never cleared on read, so reading into an instance that already has entries
    ''' adds to them.
    ''' </summary>
    Public location As New List(Of String)
    Public industry As New List(Of Industry)
    Public stage As New List(Of String)

    Public Function GetSchema() As System.Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema
    End Function

    Public Sub ReadXml(ByVal reader As System.Xml.XmlReader) Implements System.Xml.Serialization.IXmlSerializable.ReadXml
        ' Consumes the company's own start tag so the loop sees only its children.
        reader.ReadStartElement()

        Do While MoveToElement(reader)
            Select Case reader.Name
                Case "ID" : Me.ID = Integer.Parse(reader.ReadElementString("ID"))
                Case "companyname" : Me.companyname = reader.ReadElementString("companyname")
                Case "organizationtype" : Me.organizationtype = reader.ReadElementString("organizationtype")
                Case "mininvestment" : Me.mininvestment = Integer.Parse(reader.ReadElementString("mininvestment"))
                Case "maxinvestment" : Me.maxinvestment = Integer.Parse(reader.ReadElementString("maxinvestment"))
                Case "description" : Me.description = reader.ReadElementString("description")
                ' A fixed en-US culture matches the format WriteXml uses, so the date reads back
                ' the same whatever the machine's culture.
                Case "updated" : Me.updated = Date.Parse(reader.ReadElementString("updated"), New CultureInfo("en-US"))

                Case "streetaddress" : Me.streetaddress = reader.ReadElementString("streetaddress")
                Case "streetaddress2" : Me.streetaddress2 = reader.ReadElementString("streetaddress2")
                Case "city" : Me.city = reader.ReadElementString("city")
                Case "state" : Me.state = reader.ReadElementString("state")
                Case "zip" : Me.zip = reader.ReadElementString("zip")

                Case "phone" : Me.phone = reader.ReadElementString("phone")
                Case "fax" : Me.fax = reader.ReadElementString("fax")
                Case "email" : Me.email = reader.ReadElementString("email")
                Case "webaddress" : Me.webaddress = reader.ReadElementString("webaddress")

                Case "location" : Me.location.Add(reader.ReadElementString)
                ' The naic attribute must be read first, because ReadElementString moves the
                ' reader past the element and its attributes.
                Case "industry" : Me.industry.Add(New Industry(reader.GetAttribute("naic"), reader.ReadElementString))
                Case "stage" : Me.stage.Add(reader.ReadElementString)

                Case Else : reader.Skip()
            End Select
        Loop

        ' Consuming the end tag leaves the reader at the next sibling, where the Companies loop
        ' expects to find the next company or its own end tag.
        reader.ReadEndElement()

    End Sub

    Public Sub WriteXml(ByVal writer As System.Xml.XmlWriter) Implements System.Xml.Serialization.IXmlSerializable.WriteXml
        writer.WriteElementString("ID", ID.ToString)
        writer.WriteElementString("companyname", companyname)
        writer.WriteElementString("organizationtype", organizationtype)
        writer.WriteElementString("mininvestment", mininvestment.ToString)
        writer.WriteElementString("maxinvestment", maxinvestment.ToString)
        writer.WriteElementString("description", description)
        ' Uses the same en-US culture as ReadXml so the text parses back there.
        writer.WriteElementString("updated", updated.ToString(New CultureInfo("en-US")))

        writer.WriteElementString("streetaddress", streetaddress)
        writer.WriteElementString("streetaddress2", streetaddress2)
        writer.WriteElementString("city", city)
        writer.WriteElementString("state", state)
        writer.WriteElementString("zip", zip)

        writer.WriteElementString("phone", phone)
        writer.WriteElementString("fax", fax)
        writer.WriteElementString("email", email)
        writer.WriteElementString("webaddress", webaddress)
        For Each str As String In location
            writer.WriteElementString("location", str)
        Next
        For Each indy As Industry In industry
            writer.WriteStartElement("industry")
            ' Writes the code as an attribute and the description as element text, the shape
            ' ReadXml rebuilds an Industry from.
            writer.WriteAttributeString("naic", indy.Naic)
            writer.WriteString(indy.Description)
            writer.WriteEndElement()
        Next
        For Each str As String In stage
            writer.WriteElementString("stage", str)
        Next
    End Sub

#Region "Serialization"

    Private Shared Function MoveToElement(ByVal reader As XmlReader) As Boolean

        Do
            Select Case reader.NodeType
                Case XmlNodeType.Element : Return True
                Case XmlNodeType.EndElement : Return False
            End Select
        Loop While reader.Read()

    End Function

#End Region


    ''' <summary>
    ''' Returns the company name, which may be Nothing if no name was read.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.companyname
    End Function

End Class
