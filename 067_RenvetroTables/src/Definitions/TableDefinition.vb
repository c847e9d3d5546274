Imports Renvetro.Data
Imports Renvetro.Tables.Interfaces
Imports System.Collections.ObjectModel
Imports System.Xml.Serialization

Namespace Definitions

    <XmlInclude(GetType(ClassicTableDefinition)), _
    CLSCompliant(True)> _
    Partial Public MustInherit Class TableDefinition
        Inherits DataItem
        Implements IDefinition
        Implements Data.ITableLastSavedID 'not implementing this interface will result in many problems due to version incompatibility

        Public Sub New()
            MyBase.New()
        End Sub


#Region "Public Categorization Methods"
        ''' <summary>
        ''' Turns an uppercase column letter into a zero-based number: "A" gives 0, "C" gives 2,
        ''' "AA" gives 26 and "BA" gives 52. Nothing, "" and "(none)" (any case) also give 0, the
        ''' same as "A".
        ''' </summary>
        Public Shared Function WorkbookColumnToNumber(ByVal col As String) As Int32

            If col Is Nothing Then
                Return 0

            End If

            If col = "" Or col.ToLower = "(none)" Then
                Return 0

            End If

            Dim rtn As Int32 = 0

            ' Start at the last letter of the column name
            Dim i As Int32 = col.Length - 1

            ' Create a character array.
            Dim characters() As Char = col.ToCharArray()

            For Each sChar As Char In characters
                Select Case i
                    Case 0
                        'Case where string length is one, no multiplication required.
                        rtn += Convert.ToInt32(sChar) - 64
                    Case Is > 0
                        'Case where string length is two or greater, multiplication required.
                        rtn += CInt(Math.Pow(26, i)) * (Convert.ToInt32(sChar) - 64)

                End Select

                i -= 1
            Next

            ' Subtract 1 to account for starting at row 0 instead of 1.
            Return rtn - 1

        End Function

        ''' <summary>
        ''' Takes a comma-separated list of columns and "start:end" ranges and returns each column
        ''' number once, in order of first appearance. For example "A,C:D,C" gives 0, 2, 3. A range
        ''' whose end comes before its start adds nothing.
        ''' </summary>
        Public Shared Function WorkbookColumnsToNumberCollection(ByVal columnsString As String) As Collection(Of Int32)

            Dim rtn As New Collection(Of Int32)
            If columnsString Is Nothing Then Return rtn
            If columnsString = "" Then Return rtn
            For Each item As String In columnsString.Split(",".ToCharArray)
                Dim col() As String = item.Split(":".ToCharArray)
                If col.Length > 1 Then
                    Dim startCol As Int32 = WorkbookColumnToNumber(col(0))
                    Dim EndCol As Int32 = WorkbookColumnToNumber(col(1))
                    For iCol As Int32 = startCol To EndCol
                        If rtn.Contains(iCol) = False Then
                            rtn.Add(iCol)
                        End If
                    Next
                Else
                    Dim currentCol As Int32 = WorkbookColumnToNumber(col(0))
                    If rtn.Contains(currentCol) = False Then
                        rtn.Add(currentCol)
                    End If
                End If

            Next

            Return rtn

        End Function

        ''' <summary>
        ''' Finds every occurrence of the prefix, ignoring case, and takes the text from there up to
        ''' the next , " ; ( ) or the end of the string. For example, prefix "rng" in
        ''' "SUM(rngA,rngB)" gives "rngA" and "rngB". Each name is kept once. Any exception ends the
        ''' search and returns the names found so far.
        ''' </summary>
        Public Shared Function ParseForAllRangeNames(ByVal stringtoParse As String, ByVal rangeNamePrefix As String) As Collection(Of String)
            Dim resultingColl As New Collection(Of String)
            If stringtoParse Is Nothing Then
                Return resultingColl
            End If
            Try

                Dim ichar As Int32
                Dim stringLength As Int32 = 0
                Dim startIndex As Int32 = 0
                Dim maxLength As Int32 = stringtoParse.Length
                ichar = 0
                Do Until ichar = -1
                    'get the index of the next range name
                    ichar = stringtoParse.IndexOf(rangeNamePrefix, startIndex, StringComparison.OrdinalIgnoreCase)
                    'if this index was not -1 then get the complete rangename
                    If ichar <> -1 Then
                        Dim rangeName As String = ""
                        For i As Int32 = ichar To maxLength - 1
                            Dim onechar As String = stringtoParse.Substring(i, 1)
                            Select Case onechar
                                Case ","c
                                    Exit For
                                Case """"c
                                    Exit For
                                Case ";"c
                                    Exit For
                                Case "("c
                                    Exit For
                                Case ")"c
                                    Exit For
                                Case Else
                                    rangeName &= onechar
                            End Select

                        Next

                        If rangeName <> "" AndAlso resultingColl.Contains(rangeName) = False Then
                            resultingColl.Add(rangeName)
                        End If
                    End If

                    ' Searching resumes one character after the last match, so overlapping
                    ' occurrences are still found.
                    startIndex = ichar + 1

                Loop
            Catch ex As System.Exception
                'Do Nothing
            End Try
            Return resultingColl
        End Function

        ''' <summary>
        ''' A value starting with "=" is kept whole as one formula item. Otherwise it is split on
        ''' any of the delimiter's characters. Nothing gives an empty collection.
        ''' </summary>
        Public Shared Function DelimitedStringToCollection(ByVal StringtoParse As String, ByVal delimiter As String) As Collection(Of String)

            Dim rtnColl As New Collection(Of String)
            If StringtoParse IsNot Nothing Then
                If StringtoParse.StartsWith("=") Then
                    rtnColl.Add(StringtoParse)
                Else
                    Dim items = StringtoParse.Split(delimiter.ToCharArray)
                    For Each item As String In items
                        If item <> "0" Then 'this filters out selections no longer in the list as disabled, not great solution but best alternative at this time
                            rtnColl.Add(item)
                        End If

                    Next
                End If

            End If

            Return rtnColl

        End Function

        ''' <summary>
        ''' For example {"a","b"} with "," gives "a,b". An empty collection gives "".
        ''' </summary>
        Public Shared Function CollectionToDelimitedString(ByVal strings As Collection(Of String), ByVal delimiter As String) As String

            Dim rtnString As String = ""
            For Each item As String In strings
                If rtnString = "" Then
                    rtnString = item
                Else
                    rtnString = rtnString & delimiter & item
                End If
            Next
            Return rtnString

        End Function

        ''' <summary>
        ''' Only "true", ignoring case, gives True. Nothing and every other value give False.
        ''' </summary>
        Public Shared Function StringToBoolean(ByVal sValue As String) As Boolean
            If sValue Is Nothing Then
                Return False
            End If
            If sValue.ToLower = "true" Then
                Return True
            Else
                Return False
            End If

        End Function
#End Region

#Region "Interface Implementations"

        ''' <summary>
        ''' Interface implementation of GetDefinitions to allow generality in table definition consumption
        ''' </summary>
        ''' <param name="workbook"></param>
        Public Function GetDefinitions(ByVal workbook As IWorkbook) As Object Implements IDefinition.GetDefinitions

            ' Forwards to the type-specific method so callers can work through IDefinition alone.
            Return Me.GetTableDefinitions(workbook)

        End Function

        ''' <summary>
        ''' Interface implementation of SaveDefinitions to allow generality in table definition consumption
        ''' </summary>
        ''' <param name="workbook"></param>
        Public Sub SaveDefinition(ByVal workbook As IWorkbook) Implements IDefinition.SaveDefinition

            Me.SaveTableDefinition(workbook)

        End Sub

        ''' <summary>
        ''' Interface implementation of RemoveDefinitions to allow generality in table definition consumption
        ''' </summary>
        ''' <param name="workbook"></param>
        Public Sub RemoveDefinition(ByVal workbook As IWorkbook) Implements IDefinition.RemoveDefinition

            Me.RemoveTableDefinition(workbook)

        End Sub
#End Region

#Region "Public Abstract (MustOverride) Methods"

        ''' <summary>
        ''' Bring this table onto the specified view
        ''' </summary>
        ''' <param name="tableView">The view to display the table on</param>
        Public MustOverride Sub Display(ByVal tableView As IDisplayTable)

        ''' <summary>
        ''' Check for table Named Range by Name
        ''' </summary>
        ''' <param name="tableView">The view to search, if the name not fully qualified assume the ownership from this display item</param>
        ''' <param name="name">The name to search for</param>        
        Public MustOverride Function ContainsNamedRange(ByVal tableView As Renvetro.Tables.IDisplayTable, ByVal name As String) As Boolean

        ''' <summary>
        ''' Adjusts rows in table view
        ''' </summary>
        ''' <param name="rangeItem">The Rangeitem to add rows to</param>
        ''' <param name="rowAdjustment">number of rows to adjust at this time</param>
        ''' <param name="tableDefinition">The chosen strategy to adjust rows</param>
        ''' <remarks>The table defintion may enforce a reset on all the formulas</remarks>
        Public MustOverride Sub AdjustRowsStrategy(ByVal rangeItem As Renvetro.Tables.RangeItem, ByVal rowAdjustment As Integer, ByVal tableDefinition As IDefinition, ByVal workbook As Renvetro.Tables.IWorkbook)


        Public MustOverride Function ReadLastSavedID(ByVal workbook As IWorkbook) As String Implements Data.ITableLastSavedID.ReadLastSavedID
        Public MustOverride Sub SaveLastSavedID(ByVal workbook As IWorkbook) Implements Data.ITableLastSavedID.SaveLastSavedID
        Public MustOverride Sub SaveTableDefinition(ByVal workbook As IWorkbook)

        Public MustOverride Sub RemoveTableDefinition(ByVal workbook As IWorkbook)

        Public MustOverride Function GetTableDefinitions(ByVal workbook As IWorkbook) As TableDefinitions

#End Region

#Region "Public Fields"
        Public Protection As Boolean = False 'turn off protection on the table
#End Region

#Region "Public Virtual (Overridable) Methods"

        Private _title As String

        <XmlElement("Title")> _
        Overridable Property Title() As String
            Get
                Return Me._title
            End Get
            Set(ByVal Value As String)
                Me._title = Value
            End Set
        End Property

        Private _titleOriginal As String

        ''' <summary>
        ''' Not serialized.
        ''' </summary>
        <XmlIgnore()> _
        Property TitleOriginal() As String
            Get
                Return Me._titleOriginal
            End Get
            Set(ByVal Value As String)
                Me._titleOriginal = Value
            End Set
        End Property

        Public MustOverride Property LastSavedID() As String Implements Data.ITableLastSavedID.LastSavedID

        ''' <summary>
        ''' Gets or sets a value indicating whether the Table Definition can be saved to database during the Close process
        ''' </summary>
        ''' <value>Boolean</value>
        ''' <returns>Boolean</returns>
        ''' <remarks>Normally set to the property of WasChanged</remarks>
        Private _isDirty As Boolean
        Public Property IsDirty() As Boolean
            Get
                Return _isDirty
            End Get
            Set(ByVal value As Boolean)
                _isDirty = value
            End Set
        End Property

#End Region

#Region "IDisposable Support"
        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overrides Sub Dispose(disposing As Boolean)
            ' Removes every UpdateDataItem handler, including the workbook handler added when
            ' loading. This drops the references the event holds to the handlers' targets. Errors
            ' while removing them are ignored.
            If Not Me.disposedValue Then
                If disposing Then
                    Try
                        Dim invokeList As System.Delegate() = MyBase.GetUpdateDataItemInvocationList
                        For Each d As System.Delegate In invokeList
                            RemoveHandler UpdateDataItem, d
                        Next
                    Catch ex As Exception
                    End Try
                End If
            End If
            Me.disposedValue = True
        End Sub


#End Region

    End Class

End Namespace
