' Holds one set of monthly figures as three entry collections, for sales, cost of sales and
' expenses, and writes the set to XML. ActualFinancialsGroup and PlannedFinancialsGroup derive
' from it, so FinancialsModel keeps actual and planned figures in the same shape. Serialize() runs
' Serialize(Stream) and drops the XML declaration line.
Imports System.Xml.Serialization
Imports System.IO

Public Class FinancialsGroup

    ''' <summary>
    ''' Each collection starts empty, so a new group can take entries and be serialized without null
    ''' checks.
    ''' </summary>
    Private _sales As New EntryCollection(Of Sales)
    Private _costOfSales As New EntryCollection(Of CostOfSales)
    Private _expenses As New EntryCollection(Of Expenses)

    ''' <summary>
    ''' With XmlElement on a collection property, XmlSerializer writes each entry as its own Sales
    ''' element directly under the group, with no wrapping list element, and maps those elements to
    ''' the Sales class.
    ''' </summary>
    <XmlElement("Sales", GetType(Sales))> _
    Public Property Sales() As EntryCollection(Of Sales)
        Get
            Return _sales
        End Get
        Set(ByVal value As EntryCollection(Of Sales))
            _sales = value
        End Set
    End Property

    <XmlElement("CostOfSales")> _
    Public Property CostOfSales() As EntryCollection(Of CostOfSales)
        Get
            Return _costOfSales
        End Get
        Set(ByVal value As EntryCollection(Of CostOfSales))
            _costOfSales = value
        End Set
    End Property

    <XmlElement("Expenses", GetType(Expenses))> _
    Public Property Expenses() As EntryCollection(Of Expenses)
        Get
            Return _expenses
        End Get
        Set(ByVal value As EntryCollection(Of Expenses))
            _expenses = value
        End Set
    End Property

    Public Overridable Sub Serialize(ByRef stream As Stream)

        Dim serializer As New XmlSerializer(Me.GetType)

        Dim ns As New XmlSerializerNamespaces
        ns.Add("", "") 'überschreibt xmlns:xsi und xmlns:xsd

        serializer.Serialize(stream, Me, ns)

    End Sub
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

End Class
