Imports System.Collections.ObjectModel
Imports Renvetro.Tables
Imports System.IO

''' <summary>
''' Keyed by name and date. Typed members cast every item to T and throw InvalidCastException on
''' any other EntryBase.
''' </summary>
Public Class EntryCollection(Of T As EntryBase)

    Inherits KeyedCollection(Of String, EntryBase)


    ''' <summary>
    ''' "Rent" and "202103" give key "Rent202103". The key is taken when the item is added;
    ''' later changes to Name or Date do not move it.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As EntryBase) As String
        Return item.Name & item.Date
    End Function

    ''' <summary>
    ''' Creates a new rangeitem, containing every columns of total Cellcount
    ''' from desired range. Use for bound the columns creating charts and
    ''' and tables with range comprehension
    ''' </summary>
    ''' <param name="startMonth">The begin of the observed time range</param>
    ''' <param name="numberOfMonths">The length of the observed time range in months</param>
    ''' <returns>A new rangeitems with cells according to time range</returns>
    ''' <remarks>Cells are already filled with the sorted values. Use rangeitem.columns.add to 
    ''' bind the cells in the range to the columns of a rangescollection</remarks>
    Public Function CreateRangeItem(ByVal startMonth As Integer, ByVal startYear As Integer, ByVal numberOfMonths As Integer) As RangeItem
        Dim startDate As String = startYear & Format(startMonth, "00")
        Return CreateRangeItem(startDate, numberOfMonths)
    End Function

    ''' <summary>
    ''' One row per name over the inclusive month range: cell 0 holds the name, cells 1 to
    ''' numberOfMonths the values. An empty result has no rows and no columns.
    ''' </summary>
    Public Function CreateRangeItem(ByVal startDate As String, ByVal numberOfMonths As Integer) As RangeItem
        Dim endDate As String = EntryBase.CalculateEndDate(startDate, numberOfMonths)
        Dim entryList As List(Of T) = New List(Of T)
        Dim index As Integer
        For Each item As EntryBase In Me
            Dim e As T = DirectCast(item, T)
            ' Text comparison orders YYYYMM values by date because all have six digits.
            If e.Date >= startDate And e.[Date] <= endDate Then
                entryList.Add(e)
            End If
        Next

        ' Sorted by joined name and date text; each run of equal names becomes one row below.
        entryList.Sort()

        ' Offset 1 keeps cell 0 for the name: "202111" over 3 months maps to 1, 2 and 3.
        Dim map As Dictionary(Of String, Integer) = GetColumnIndexMapping(startDate, numberOfMonths, 1)

        Dim items As RangeItem = New RangeItem

        Dim currentRow As Row = Nothing
        With items
            Dim addRow As Boolean
            For Each e As T In entryList
                addRow = False
                If currentRow Is Nothing Then
                    addRow = True

                Else
                    ' A name differing from the current row's starts a new row; a name
                    ' reappearing after another gets a second row.
                    If e.Name <> CType(currentRow.Cells(0), Cell).Text Then
                        addRow = True
                    End If

                End If

                If addRow Then
                    currentRow = New Row
                    ' The name, one cell per month and a last cell left empty; 12 months give
                    ' 14 cells.
                    For index = 1 To numberOfMonths + 2
                        currentRow.Cells.Add()
                    Next
                    CType(currentRow.Cells(0), Cell).Text = e.Name
                    items.Rows.Add(currentRow)
                End If

                CType(currentRow.Cells(map(e.Date)), Cell).Text = e.Value

            Next

        End With

        items.Columns = New ColumnCollection(items.Rows)
        If items.Rows.Count > 0 Then
            Dim cellCount As Integer = CType(items.Rows(0), Row).Cells.Count
            For index = 1 To cellCount
                items.Columns.Add()
            Next
        End If
        items.Columns.SynchronizeColumnsAndRowCells = True
        Return items

    End Function

    ''' <summary>
    ''' Maps each consecutive month to columnOffset plus its position; zero or fewer months give
    ''' an empty map.
    ''' </summary>
    Private Function GetColumnIndexMapping(ByVal startDate As String, _
                                            ByVal numberOfMonths As Integer, _
                                            Optional ByVal columnOffset As Integer = 0) As Dictionary(Of String, Integer)

        Dim d As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)

        Dim monthDate As New DateTime(Left(startDate, 4), Right(startDate, 2), 1)
        Dim index As Integer
        For index = 0 To numberOfMonths - 1
            d.Add(monthDate.Year & Format(monthDate.Month, "00"), index + columnOffset)
            monthDate = monthDate.AddMonths(1)
        Next
        Return d
    End Function


    ''' <summary>
    ''' Throws KeyNotFoundException when no entry has this name and date.
    ''' </summary>
    Default Public Overloads Property Item(ByVal name As String, ByVal [date] As String) As T
        Get
            Return DirectCast(MyBase.Item(name & [date]), T)
        End Get
        Set(ByVal newValue As T)
        End Set
    End Property

    ''' <summary>
    ''' The month is not range-checked here; ("Rent", 3, 2021) looks up "Rent202103".
    ''' </summary>
    Default Public Overloads Property Item(ByVal name As String, ByVal month As Integer, ByVal year As Integer) As T
        Get
            Return DirectCast(MyBase.Item(name & year & Format(month, "00")), T)
        End Get
        Set(ByVal newValue As T)

        End Set
    End Property


    Public Overridable Overloads ReadOnly Property Items(ByVal name As String) As IList(Of T)
        Get
            Dim result As New Collection(Of T)
            For Each item As EntryBase In Me
                Dim e As T = DirectCast(item, T)
                If e.Name = name Then
                    result.Add(e)

                End If
            Next
            Return result
        End Get
    End Property

    Public Overridable Overloads ReadOnly Property Items(ByVal startDate As String, ByVal endDate As String) As IList(Of T)
        Get
            Dim result As New Collection(Of T)
            For Each item As EntryBase In Me
                Dim e As T = DirectCast(item, T)
                If e.Date >= startDate And e.Date <= endDate Then
                    result.Add(e)

                End If
            Next
            Return result
        End Get
    End Property

    Public Overridable Overloads ReadOnly Property Items(ByVal name As String, ByVal startDate As String, ByVal endDate As String) As IList(Of T)
        Get
            Dim result As New Collection(Of T)
            For Each item As EntryBase In Me
                Dim e As T = DirectCast(item, T)
                If e.Name = name And e.Date >= startDate And e.Date <= endDate Then
                    result.Add(e)

                End If
            Next
            Return result
        End Get
    End Property

    ''' <summary>
    ''' The date is stored unchecked; an existing name and date makes the base Add throw
    ''' ArgumentException instead of summing.
    ''' </summary>
    Overloads Function Add(ByVal name As String, _
                    ByVal value As Double, _
                    ByVal [date] As String) As T


        Dim entry As T = Activator.CreateInstance(Of T)()
        entry.Name = name
        entry.Date = [date]
        entry.SetValue(value)


        MyBase.Add(entry)

        Return entry

    End Function

    ''' <summary>
    ''' Goes through the month/year overload, so the day is ignored and an existing entry is
    ''' summed.
    ''' </summary>
    Overloads Function Add(ByVal name As String, _
            ByVal value As Double, _
            ByVal [date] As DateTime) As T

        Return Add(name, value, [date].Month, [date].Year)
    End Function

    ''' <summary>
    ''' Adds an entryBase to the Collection. An overloaded function
    ''' exists that allows to specify the date by one string of the format YYYYMM
    ''' </summary>
    ''' <param name="name">The name of the value</param>
    ''' <param name="value">the value of the entry</param>
    ''' <param name="month">The month in which the value occured</param>
    ''' <param name="year">The year in which the value occured</param>
    ''' <returns>the entry object representing the added value, of the desired
    ''' generic type</returns>
    Overloads Function Add(ByVal name As String, _
                    ByVal value As Double, _
                    ByVal month As Integer, _
                    ByVal year As Integer) As T

        Dim entry As T = Activator.CreateInstance(Of T)()
        entry.Name = name
        entry.SetDate(month, year)

        entry.SetValue(value)

        ' The same name and month absorbs the value: adding 100 then 50 for Rent in 202103
        ' leaves one entry of 150.
        If Me.Contains(GetKeyForItem(entry)) Then
            Dim existing As T = Me.Item(GetKeyForItem(entry))
            existing.SetValue(existing.GetValue + value)
            entry = existing

        Else

            MyBase.Add(entry)

        End If
        Return entry

    End Function

    ''' <summary>
    ''' Only the two exact declaration forms below are removed; the wrapper element has none.
    ''' </summary>
    Public Function Serialize() As String
        Dim stream As Stream = New MemoryStream(1024)
        Serialize(stream)
        stream.Position = 0


        Dim sr As New StreamReader(stream)
        Dim result As String = sr.ReadToEnd
        'Serializing an XMLDocument automatically adds new headers, which shouldn't happen when serializing
        'more than one XMLdocument.
        result = Replace(result, "<?xml version=""1.0""?>", "", , , vbBinaryCompare)
        result = Replace(result, "<?xml version=""1.0"" encoding=""utf-8""?>", "", , , vbBinaryCompare)

        Return result
    End Function

    ''' <summary>
    ''' Wraps the entries in one element named after T, such as SalesCollection. The writer is
    ''' not closed, so the caller's stream stays open.
    ''' </summary>
    Public Sub Serialize(ByRef stream As Stream)
        Dim entry As T
        Dim sw As StreamWriter = New StreamWriter(stream)

        sw.Write("<" & GetType(T).Name & "Collection")
        ' End angle bracket.
        sw.Write(">")
        ' Entries write straight to the stream past the writer's buffer; without this flush
        ' the opening tag would land after them.
        sw.Flush()

        For Each Item As EntryBase In Me
            entry = CType(Item, T)
            entry.Serialize(stream)
        Next

        sw.Write("</" & GetType(T).Name & "Collection>")
        sw.Flush()

    End Sub

End Class
