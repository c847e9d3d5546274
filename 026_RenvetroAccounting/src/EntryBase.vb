' One named monthly amount, shared by the Sales, CostOfSales and Expenses subclasses. The amount
' is kept as text in Value and the month as a YYYYMM string in Date. SetValue and GetValue convert
' between Double and that text, and SetDate, GetMonth, GetYear and CalculateEndDate build or take
' apart the YYYYMM form. Serialize writes the object with XmlSerializer under its runtime type and
' without namespace declarations. Deserialize reads such XML into a second instance and copies its
' values onto this one.
Imports System.Xml.Serialization
Imports System.IO

<XmlInclude(GetType(Expenses)), _
 XmlInclude(GetType(Sales)), _
 XmlInclude(GetType(CostOfSales))> _
Public Class EntryBase

    Implements IComparable

    Private _value As String
    Private _name As String
    Private _financialsGroup As FinancialsGroupEnum
    Private _date As String


    ''' <summary>
    ''' Deserializes a separate instance of the runtime type, then copies its public fields and
    ''' writable properties onto Me. Values that came back Nothing are skipped, so the current value
    ''' stays; XmlIgnore properties such as FinancialsGroup come back Nothing and therefore keep
    ''' theirs.
    ''' </summary>
    Public Overridable Sub Deserialize(ByVal stream As Stream)
        Dim xmlserializer As New XmlSerializer(Me.GetType)

        Dim Type As Type = Me.GetType
        Dim obj As Object = xmlserializer.Deserialize(stream)


        For Each fi As System.Reflection.FieldInfo In Type.GetFields
            Dim v As Object = fi.GetValue(obj)
            If Not v Is Nothing Then
                fi.SetValue(Me, v)
            End If
        Next

        For Each pi As System.Reflection.PropertyInfo In Type.GetProperties
            If pi.CanWrite Then
                Dim v As Object = pi.GetValue(obj, Nothing)
                If Not v Is Nothing Then
                    pi.SetValue(Me, v, Nothing)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Writes the text into a memory stream with the writer's default encoding, then flushes and
    ''' rewinds before parsing; without the flush the stream would still be empty when read.
    ''' </summary>
    Public Sub Deserialize(ByVal serializedData As String)
        Dim stream As New MemoryStream(Len(serializedData))
        Dim writer As New StreamWriter(stream)
        writer.Write(serializedData)
        writer.Flush()
        writer.BaseStream.Position = 0
        Deserialize(writer.BaseStream)
        writer.Close()
    End Sub

    Public Sub Deserialize(ByVal xmlElement As System.Xml.XmlElement)
        Deserialize(xmlElement.OuterXml)
    End Sub

    Public Overridable Sub Serialize(ByRef stream As Stream)

        Dim serializer As New XmlSerializer(Me.GetType)
        Dim ns As New XmlSerializerNamespaces
        ns.Add("", "") 'überschreibt xmlns:xsi und xmlns:xsd

        serializer.Serialize(stream, Me, ns)

    End Sub

    ''' <summary>
    ''' XmlSerializer puts the XML declaration on its own first line. That line is read separately
    ''' and dropped when it is the declaration, so the result can sit inside a larger document; if
    ''' nothing follows it, the declaration line is returned.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim ImportFilePath As String

        Dim stream As Stream = New MemoryStream(1024)
        Serialize(stream)

        stream.Flush()
        stream.Position = 0

        Dim streamReader As New StreamReader(stream)
        ImportFilePath = streamReader.ReadLine()

        Dim s As String = streamReader.ReadToEnd()
        If Left(ImportFilePath, 14) <> "<?xml version=" Then
            Return ImportFilePath & s

        Else
            If s.Length = 0 Then
                Return (ImportFilePath)
            Else

                Return (s)
            End If
        End If


    End Function

    <XmlElement("Name")> _
    Public Overridable Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property FinancialsGroup() As FinancialsGroupEnum
        Get
            Return _financialsGroup
        End Get
        Set(ByVal value As FinancialsGroupEnum)
            _financialsGroup = value
        End Set
    End Property

    ''' <summary>
    ''' Prefixes the group ID and a slash, e.g. group "G1" and name "Rent" give "G1/Rent"; without a
    ''' group it is the name alone.
    ''' </summary>
    <XmlIgnore()> _
    Public ReadOnly Property LongID() As String
        Get
            If _financialsGroup Is Nothing Then
                Return Name

            Else
                Return Me.FinancialsGroup.ID & "/" & Name
            End If
        End Get
    End Property

    Public Sub New()
    End Sub


    <XmlElement("Value")> _
    Public Overridable Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property

    ''' <summary>
    ''' Val reads the leading number with a period as decimal separator whatever the culture, so
    ''' "12.5" gives 12.5 and text not starting with a number gives 0.
    ''' </summary>
    Public Function GetValue() As Double
        Return Val(Value)
    End Function

    ''' <summary>
    ''' Stores the number with a period as decimal separator, as GetValue reads it.
    ''' </summary>
    Public Sub SetValue(ByVal d As Double)
        Value = d.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Sub

    ''' <summary>
    ''' Value composed of month and year in the format YYYYMM
    ''' </summary>
    ''' <value>Value composed of month and year in the format YYYYMM</value>
    ''' <returns>Value composed of month and year in the format YYYYMM</returns>
    <XmlElement("Date")> _
    Public Property [Date]() As String
        Get
            Return _date
        End Get
        Set(ByVal value As String)
            _date = value
        End Set
    End Property

    ''' <summary>
    ''' For month 3 and year 2021 this stores "202103"; the zero-padded month is what GetMonth and
    ''' GetYear cut apart.
    ''' </summary>
    Public Sub SetDate(ByVal month As Integer, ByVal year As Integer)
        If month < 1 Or month > 12 Then
            Throw New Exception("Month must be between 1 and 12")
        End If

        [Date] = year & Format(month, "00")

    End Sub

    Public Sub SetDate(ByVal value As DateTime)
        [Date] = value.Year & Format(value.Month, "00")
    End Sub

    ''' <summary>
    ''' Takes the last two characters of Date; when Date is Nothing the function falls through and
    ''' returns 0.
    ''' </summary>
    Public Function GetMonth() As Integer
        If Not [Date] Is Nothing Then
            Return Val(Right([Date], 2))
        End If
    End Function

    Public Function GetYear() As Integer
        If Not [Date] Is Nothing Then
            Return Val(Left([Date], 4))
        End If
    End Function

    ''' <summary>
    ''' The start month counts as the first month, so start "202111" with 3 months adds 2 months and
    ''' gives "202201"; AddMonths carries the year over.
    ''' </summary>
    Public Shared Function CalculateEndDate(ByVal startDate As String, ByVal numberOfMonths As Integer) As String
        Dim endDate As New DateTime(Left(startDate, 4), Right(startDate, 2), 1)
        endDate = endDate.AddMonths(numberOfMonths - 1)
        Return endDate.Year & Format(endDate.Month, "00")
    End Function

    ''' <summary>
    ''' Compares name and date joined as one string, ignoring case, so entries of one name sort
    ''' together in month order; an argument that is not an EntryBase makes DirectCast throw.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim other As EntryBase = DirectCast(obj, EntryBase)
        Return StrComp(Name & [Date], other.Name & other.Date, CompareMethod.Text)
    End Function
End Class
