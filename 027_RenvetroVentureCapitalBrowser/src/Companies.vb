' Holds a set of Company records keyed by their ID, reads and writes them as one XML element, and
' filters them into new sets. ReadXml reads the Currency and AllowState attributes, then hands
' each child element to an XmlSerializer for Company, which runs Company.ReadXml. WriteXml mirrors
' this, writing the attributes before any child element. The search methods build fresh Companies
' instances, and those keep the default Currency and AllowState rather than the source's values.
' The index methods collect distinct stage, location and industry values for building filters.
Imports System.Collections.ObjectModel
Imports System.Xml
Imports System.Xml.Serialization

Public Class Companies
    Inherits KeyedCollection(Of Integer, Company)
    Implements IXmlSerializable

    ''' <summary>
    ''' Written as an attribute by WriteXml and replaced on load only when the attribute is present
    ''' and non-empty.
    ''' </summary>
    Public Currency As String = "$"
    ''' <summary>
    ''' Stored in XML as "1" or "0"; on load any non-zero integer reads as True, and a non-numeric
    ''' value makes Integer.Parse throw.
    ''' </summary>
    Public AllowState As Boolean = True

    ''' <summary>
    ''' Keys each item by its ID, so adding a second company with an ID already present throws, and
    ''' changing an ID after adding does not re-key the item.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As Company) As Integer
        Return item.ID
    End Function

    Public Function GetSchema() As System.Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema
    End Function

    Public Sub ReadXml(ByVal reader As System.Xml.XmlReader) Implements System.Xml.Serialization.IXmlSerializable.ReadXml

        Dim serializer As XmlSerializer
        ' Clearing first means a load replaces the whole contents instead of merging into them.
        Me.Clear()
        Dim currencyAttribute As String = reader.GetAttribute("Currency")

        If Not String.IsNullOrEmpty(currencyAttribute) Then Me.Currency = currencyAttribute

        Dim s As String = reader.GetAttribute("AllowState")

        If Not String.IsNullOrEmpty(s) Then Me.AllowState = Convert.ToBoolean(Integer.Parse(s))

        ' Attributes must be read before this call, because it moves the reader past the start tag
        ' into the child content.
        reader.ReadStartElement()
        serializer = New XmlSerializer(GetType(Company))

        ' MoveToElement stops at the parent's end tag, so the loop ends after the last company;
        ' whitespace and comments between companies are skipped.
        Do While MoveToElement(reader)

            Dim company As Company
            company = CType(serializer.Deserialize(reader), Company)
            Me.Add(company)

        Loop

    End Sub

    Public Sub WriteXml(ByVal writer As System.Xml.XmlWriter) Implements System.Xml.Serialization.IXmlSerializable.WriteXml
        Dim serializer As XmlSerializer = New XmlSerializer(GetType(Company))

        writer.WriteAttributeString("Currency", Me.Currency)
        writer.WriteAttributeString("AllowState", If(Me.AllowState, "1", "0"))

        For Each company As Company In Me
            serializer.Serialize(writer, company)
        Next

    End Sub

    ''' <summary>
    ''' Returns one more than the highest ID. For IDs 3 and 7 it returns 8, and an empty set returns
    ''' 1; since the running maximum starts at 0, the result is never below 1.
    ''' </summary>
    Public Function GetNewId() As Integer
        GetNewId = 0

        For Each item As Company In Me
            If item.ID > GetNewId Then GetNewId = item.ID
        Next
        GetNewId += 1
    End Function

    ''' <summary>
    ''' Advances over non-element nodes such as whitespace, text and comments. It returns True on a
    ''' start element, and False on an end element or when the reader runs out of input.
    ''' </summary>
    Private Shared Function MoveToElement(ByVal reader As XmlReader) As Boolean

        Do
            Select Case reader.NodeType
                Case XmlNodeType.Element : Return True
                Case XmlNodeType.EndElement : Return False
            End Select
        Loop While reader.Read()

    End Function

#Region "Static"

#Region "Load"

    ''' <summary>
    ''' Deserialising the Companies type makes the serializer call ReadXml above, which fills the
    ''' new instance.
    ''' </summary>
    Public Shared Function Load(ByVal XmlReader As XmlReader) As Companies
        Dim serializer As New XmlSerializer(GetType(Companies))
        Return CType(serializer.Deserialize(XmlReader), Companies)
    End Function

#End Region

#Region "Search"

    Public Function SearchByStage(ByVal Stage As String) As Companies
        Dim Matches As New Companies
        For Each comp As Company In Me
            ' List Contains is an exact item match, not a substring test. A company tagged
            ' "Flexible" matches every stage query.
            If comp.stage.Contains(Stage) OrElse comp.stage.Contains("Flexible") Then Matches.Add(comp)
        Next
        Return Matches
    End Function

    Public Function SearchByLocation(ByVal Location As String) As Companies
        Dim Matches As New Companies
        For Each comp As Company In Me
            ' Matching works as in SearchByStage: either the exact location or "Flexible".
            If comp.location.Contains(Location) OrElse comp.location.Contains("Flexible") Then Matches.Add(comp)
        Next
        Return Matches
    End Function

    Public Function SearchByIndustry(ByVal Industry As Industry) As Companies
        Dim Matches As New Companies
        For Each comp As Company In Me
            ' Uses Industry's own equality; if that fails, the company still matches when any of
            ' its industries has the description "Flexible".
            If comp.industry.Contains(Industry) Then
                Matches.Add(comp)
            Else
                For Each ind As Industry In comp.industry
                    If ind.Description = "Flexible" Then
                        Matches.Add(comp)
                        Exit For
                    End If
                Next
            End If
        Next
        Return Matches
    End Function

    ''' <summary>
    ''' Keeps companies whose min to max investment range shares at least one value with Min to Max,
    ''' with both ends counted. For example, 100–500 against 400–1000 matches, while 100–300 against
    ''' 400–1000 does not.
    ''' </summary>
    Public Function SearchByNeeds(ByVal Min As Integer, ByVal Max As Integer) As Companies
        Dim Matches As New Companies
        For Each comp As Company In Me
            If Overlap(comp.mininvestment, comp.maxinvestment, Min, Max) Then Matches.Add(comp)
        Next
        Return Matches
    End Function

#End Region

#Region "IndexListOf()"

    ''' <summary>
    ''' Distinct values are kept in first-seen order; each check is a linear list search.
    ''' </summary>
    Public Function GetAllIndustries() As List(Of Industry)
        GetAllIndustries = New List(Of Industry)
        For Each comp As Company In Me
            For Each ind As Industry In comp.industry
                If Not GetAllIndustries.Contains(ind) Then GetAllIndustries.Add(ind)
            Next
        Next
    End Function

    Public Function GetAllStages() As List(Of String)
        GetAllStages = New List(Of String)
        For Each comp As Company In Me
            For Each str As String In comp.stage
                If Not GetAllStages.Contains(str) Then GetAllStages.Add(str)
            Next
        Next
    End Function

    Public Function GetAllLocations() As List(Of String)
        GetAllLocations = New List(Of String)
        For Each comp As Company In Me
            For Each str As String In comp.location
                If Not GetAllLocations.Contains(str) Then GetAllLocations.Add(str)
            Next
        Next
    End Function

#End Region

    ''' <summary>
    ''' Checking all four endpoints also catches the case where one range contains the other. For
    ''' example, query 0–1000 holds company 100–500 because 100 lies inside it.
    ''' </summary>
    Private Shared Function Overlap(ByVal Min1 As Integer, ByVal Max1 As Integer, ByVal Min2 As Integer, ByVal Max2 As Integer) As Boolean
        'Check if either range has an end inside the other
        If InBetween(Min1, Min2, Max2) OrElse InBetween(Max1, Min2, Max2) OrElse InBetween(Min2, Min1, Max1) OrElse InBetween(Max2, Min1, Max1) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Both bounds are inclusive, so ranges that only touch, such as 100–400 and 400–900, still
    ''' overlap.
    ''' </summary>
    Private Shared Function InBetween(ByVal Value As Integer, ByVal Min As Integer, ByVal Max As Integer) As Boolean
        If Value < Min OrElse Value > Max Then Return False
        Return True
    End Function

#End Region

End Class
