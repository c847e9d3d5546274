' Holds one table definition that is stored as a row of a workbook's "Table Definitions" range,
' turns those rows into a TableDefinitions collection, writes them back, and applies a definition
' to a spreadsheet view. GetTableDefinitions reads each row's cells into a new
' ClassicTableDefinition. It then makes a second pass over the rows to parse each definition's
' builder XML, because deriving the PAV settings needs every other definition to be loaded
' already. Finally it links definitions that share an alternate-view group. Data range names and
' the last saved ID come from a separate named range whose name is stored in the row, and the
' nested BuilderXML class writes and reads the small XML block that carries the PAV flag, PAV
' number and group ID.
Imports Renvetro.Views
Imports Renvetro.Views.AlternateViews
Imports Renvetro.Data
Imports Renvetro.Editor
Imports Renvetro.Fact
Imports Renvetro.FindAndReplace


Imports System.Xml.Serialization

Namespace Definitions
''' <summary>
''' The System.Xml.Serialization attributes on the properties fix the element and attribute names
''' used when this type is serialized, so renaming a property alone keeps the format, but changing
''' an attribute name changes it.
''' </summary>
<XmlRoot("ClassicTableDefinition")> Public Class ClassicTableDefinition
    Inherits TableDefinition
    Implements IAlternateView

#Region "Properties"
#Region "IAlternateView Properties"

    ''' <summary>
    ''' GenerateAlternateViews uses this as the key to gather definitions into one shared
    ''' collection; Nothing means the definition joins no group.
    ''' </summary>
    Private _alternateViewGroupID As String
    ''' <summary>
    ''' This is the definition's label within its group. An empty or Nothing value also keeps it out
    ''' of grouping, because VB string comparison treats Nothing as equal to the empty string.
    ''' </summary>
    Private _alternateViewText As String


    ''' <summary>
    ''' Every member of a group points at the same collection, and that collection also holds the
    ''' member itself.
    ''' </summary>
    Private _alternateViews As IAlternateViewCollection
    Public Property AlernateViewGroupID() As String Implements IAlternateView.AlernateViewGroupID
        Get
            Return _alternateViewGroupID
        End Get
        Set(ByVal value As String)
            _alternateViewGroupID = value
        End Set
    End Property


    Public Property AlternateViews() As IAlternateViewCollection Implements IAlternateView.AlternateViews
        Get
            Return _alternateViews
        End Get
        Set(ByVal value As IAlternateViewCollection)
            _alternateViews = value
        End Set
    End Property
    Public Property Text() As String Implements IAlternateView.Text
        Get
            Return _alternateViewText
        End Get
        Set(ByVal value As String)
            _alternateViewText = value
        End Set
    End Property
    ''' <summary>
    ''' Maps the interface's ID onto the base ID property, so a definition's alternate-view ID and
    ''' its table ID are one value and cannot drift apart.
    ''' </summary>
    Private Property IAlternateView_ID As String Implements IAlternateView.ID
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property
#End Region


    ''' <summary>
    ''' These display range names are split from the comma-delimited column 3 of the row. When a
    ''' definition is a PAV object, the second entry becomes its PAVMonthlyColumnRange.
    ''' </summary>
    Private _rangenames As New Collections.ObjectModel.Collection(Of String)

    Private _worksheet As String
    ''' <summary>
    ''' Names read from the rows below the first row of the DbRangeGroupName range. The first entry
    ''' is the default target for a bare fr_ formula reset.
    ''' </summary>
    Private _dataRanges As New Collections.ObjectModel.Collection(Of String)
    Private _views As Boolean
    Private _viewState As MonthlyViewsEnum
    Private _pavObject As Boolean

    Private _pavMonthlyColumnRange As String
    ''' <summary>
    ''' Defaults to tbPlanned, so a PAV object whose builder XML omits pavNumber gets quarter
    ''' columns E,H,K,N.
    ''' </summary>
    Private _pavNumber As TableDataEnum = TableDataEnum.tbPlanned
    ''' <summary>
    ''' Frozen row and column counts passed to FreezePanes in Display. GetTableDefinitions loads
    ''' FixedCols as a non-negative count, because numeric text goes through Math.Abs.
    ''' </summary>
    Private _fixedRows As Integer
    Private _fixedCols As Integer

    Private _insertRows As Boolean
    ''' <summary>
    ''' Column number of the duplicate-insert column, or 0 when there is none. When the row has no
    ''' builder XML, a non-zero value is copied into a synthesized duplicateInsertRules element.
    ''' </summary>
    Private _duplicateInsertCol As Integer

    Private _sortRows As Boolean

    Private _printCols As String
    Private _appCols As String
    Private _helpID As String
    Private _isDisplayInitialized As Boolean

    Private _maxRow As Long
    Private _maxCol As Long

    Private _showColumns As New Collections.ObjectModel.Collection(Of Long)
    Private _currentSelection As String
    ''' <summary>
    ''' Ranges this table hides. UnHideRanges below holds every other rowhide_/colhide_ name, and it
    ''' is rebuilt only when the hide-range cell holds a formula.
    ''' </summary>
    Private _hideRanges As New Collections.ObjectModel.Collection(Of String)
    Private _unHideRanges As New Collections.ObjectModel.Collection(Of String)
    Private _formulaResets As New FormulaResets()

    Private _isUserDefined As Boolean
    Private _printRange As String
    Private _linkedTables As New Collections.ObjectModel.Collection(Of String)
    Private _groupID As String
    Private _dbRangeGroupName As String

    ''' <summary>
    ''' Column number for row insert rules. When InsertRows is on but the cell gives 0, loading
    ''' substitutes 20.
    ''' </summary>
    Private _insertRulesCol As Integer
    Private _rowHelpCol As Integer
    'This is used for table definitions that have multiple views
    Private _showRanges As New Collections.ObjectModel.Collection(Of String)
    Private _publishHideRanges As New Collections.ObjectModel.Collection(Of String)


    Private _appYearCols As String
    Private _quartersRulesCol As Integer
    ''' <summary>
    ''' Letters of the four quarter columns. BuilderXML.Parse fills them in from PAVNumber for PAV
    ''' objects.
    ''' </summary>
    Private _quarterlyCols As String
    Private _rowIDCol As Integer
    ''' <summary>
    ''' Read from, and written to, the first cell of the DbRangeGroupName range.
    ''' </summary>
    Private _lastSavedID As String
    ''' <summary>
    ''' Holds either the duplicateInsertRules element from the builder XML, or one built from
    ''' DuplicateInsertCol when the builder XML is empty.
    ''' </summary>
    Private _objInsertRules As Xml.XmlElement
#End Region
#Region "Properties"
    ''' <summary>
    ''' Position of this definition's row in the Table Definitions range, counted from 0 at the
    ''' header row, so the first definition has 1. SaveTableDefinition writes back to this row.
    ''' </summary>
    Public Property RowIndex() As Long
        Get
            Return _rowIndex
        End Get
        Set(ByVal value As Long)
            _rowIndex = value
        End Set
    End Property

    Private _rowIndex As Long

    ''' <summary>
    ''' Round-trips through the builder XML rather than through a row cell.
    ''' </summary>
    <XmlAttribute("GroupID")> Public Property GroupID() As String
        Get
            Return _groupID
        End Get
        Set(ByVal value As String)
            _groupID = value
        End Set
    End Property

    <XmlArray("DisplayRanges"), XmlArrayItem("DisplayRange")> Public Property RangeNames() As Collections.ObjectModel.Collection(Of String)
        Get
            Return _rangenames
        End Get
        Set(ByVal value As Collections.ObjectModel.Collection(Of String))
            _rangenames = value
        End Set
    End Property
    <XmlElement("WorkSheet")> Public Property Worksheet() As String
        Get
            Return _worksheet
        End Get
        Set(ByVal value As String)
            _worksheet = value
        End Set
    End Property

    <XmlArray("DataRanges"), XmlArrayItem("DataRange")> Public Property DataRanges() As Collections.ObjectModel.Collection(Of String)
        Get
            Return _dataRanges
        End Get
        Set(ByVal value As Collections.ObjectModel.Collection(Of String))
            _dataRanges = value
        End Set
    End Property
    <XmlElement("Views")> Public Property Views() As Boolean
        Get
            Return _views
        End Get
        Set(ByVal value As Boolean)
            _views = value
        End Set
    End Property
    <XmlElement("ViewState")> Public Property ViewState() As MonthlyViewsEnum
        Get
            Return _viewState
        End Get
        Set(ByVal value As MonthlyViewsEnum)
            _viewState = value
        End Set
    End Property

    ''' <summary>
    ''' Comes from the builder XML or, when that is empty, from DeterminePAVProperties. When it is
    ''' true, Parse fills QuarterlyCols from PAVNumber.
    ''' </summary>
    <XmlElement("PAVObject")> Public Property PAVObject() As Boolean
        Get
            Return _pavObject
        End Get
        Set(ByVal value As Boolean)
            _pavObject = value
        End Set
    End Property
    <XmlElement("PAVMonthlyColumnRange")> Public Property PAVMonthlyColumnRange() As String
        Get
            Return _pavMonthlyColumnRange
        End Get
        Set(ByVal value As String)
            _pavMonthlyColumnRange = value
        End Set
    End Property
    ''' <summary>
    ''' Stored in the builder XML as its integer value; for example, tbPlannedYear2 is written as
    ''' 100.
    ''' </summary>
    <XmlElement("PAVNumber")> Public Property PAVNumber() As TableDataEnum
        Get
            Return _pavNumber
        End Get
        Set(ByVal value As TableDataEnum)
            _pavNumber = value
        End Set
    End Property
    <XmlElement("FixedRows")> Public Property FixedRows() As Integer
        Get
            Return _fixedRows
        End Get
        Set(ByVal value As Integer)
            _fixedRows = value
        End Set
    End Property
    <XmlElement("FixedCols")> Public Property FixedCols() As Integer
        Get
            Return _fixedCols
        End Get
        Set(ByVal value As Integer)
            _fixedCols = value
        End Set
    End Property
    <XmlElement("InsertRows")> Public Property InsertRows() As Boolean
        Get
            Return _insertRows
        End Get
        Set(ByVal value As Boolean)
            _insertRows = value
        End Set
    End Property
    <XmlElement("DuplicateInsertCol")> Public Property DuplicateInsertCol() As Integer
        Get
            Return _duplicateInsertCol
        End Get
        Set(ByVal value As Integer)
            _duplicateInsertCol = value
        End Set
    End Property
    <XmlElement("SortRows")> Public Property SortRows() As Boolean
        Get
            Return _sortRows
        End Get
        Set(ByVal value As Boolean)
            _sortRows = value
        End Set
    End Property
    <XmlElement("PrintCols")> Public Property PrintCols() As String
        Get
            Return _printCols
        End Get
        Set(ByVal value As String)
            _printCols = value
        End Set
    End Property
    <XmlElement("AppCols")> Public Property AppCols() As String
        Get
            Return _appCols
        End Get
        Set(ByVal value As String)
            _appCols = value
        End Set
    End Property

    <XmlElement("HelpID")> Public Property HelpID() As String
        Get
            Return _helpID
        End Get
        Set(ByVal value As String)
            _helpID = value
        End Set
    End Property
    <XmlElement("IsDisplayInitialized")> Public Property IsDisplayInitialized() As Boolean
        Get
            Return _isDisplayInitialized
        End Get
        Set(ByVal value As Boolean)
            _isDisplayInitialized = value
        End Set
    End Property
    <XmlElement("MaxRows")> Public Property MaxRow() As Long
        Get
            Return _maxRow
        End Get
        Set(ByVal value As Long)

            _maxRow = value
        End Set
    End Property
    <XmlElement("MaxCol")> Public Property MaxCol() As Long
        Get
            Return _maxCol
        End Get
        Set(ByVal value As Long)

            _maxCol = value

        End Set
    End Property

    <XmlArrayItem("ShowColumn"), XmlArray("ShowColumns")> Public Property ShowColumns() As Collections.ObjectModel.Collection(Of Long)
        Get
            Return _showColumns
        End Get
        Set(ByVal value As Collections.ObjectModel.Collection(Of Long))
            _showColumns = value
        End Set
    End Property
    <XmlElement("CurrentSelection")> Public Property CurrentSelection() As String
        Get
            Return _currentSelection
        End Get
        Set(ByVal value As String)
            _currentSelection = value
        End Set
    End Property

    <XmlArrayItem("HideRange"), XmlArray("HideRanges")> Public Property HideRanges() As Collections.ObjectModel.Collection(Of String)
        Get
            Return _hideRanges
        End Get
        Set(ByVal value As Collections.ObjectModel.Collection(Of String))
            _hideRanges = value
        End Set
    End Property
    <XmlArrayItem("UnHideRange"), XmlArray("UnHideRanges")> Public Property UnHideRanges() As Collections.ObjectModel.Collection(Of String)
        Get
            Return _unHideRanges
        End Get
        Set(ByVal value As Collections.ObjectModel.Collection(Of String))
            _unHideRanges = value
        End Set
    End Property

    <XmlArrayItem("FormulaResetItem"), XmlArray("FormulaResets")> Public Property FormulaResets() As FormulaResets
        Get
            Return _formulaResets
        End Get
        Set(ByVal value As FormulaResets)
            _formulaResets = value
        End Set
    End Property
    <XmlElement("IsUserDefined")> Public Property IsUserDefined() As Boolean
        Get
            Return _isUserDefined
        End Get
        Set(ByVal value As Boolean)
            _isUserDefined = value
        End Set
    End Property
    <XmlElement("PrintRange")> Public Property PrintRange() As String
        Get
            Return _printRange
        End Get
        Set(ByVal value As String)
            _printRange = value
        End Set
    End Property

    <XmlArray("LinkedTables"), XmlArrayItem("LinkedTable")> Public Property LinkedTables() As Collections.ObjectModel.Collection(Of String)
        Get
            Return _linkedTables
        End Get
        Set(ByVal value As Collections.ObjectModel.Collection(Of String))
            _linkedTables = value
        End Set
    End Property
    <XmlElement("DBRangeGroupName")> Public Property DbRangeGroupName() As String
        Get
            Return _dbRangeGroupName
        End Get
        Set(ByVal value As String)
            _dbRangeGroupName = value
        End Set
    End Property

    <XmlElement("InsertRulesCol")> Public Property InsertRulesCol() As Integer
        Get
            Return _insertRulesCol
        End Get
        Set(ByVal value As Integer)
            _insertRulesCol = value
        End Set
    End Property

    <XmlElement("RowHelpCol")> Public Property RowHelpCol() As Integer
        Get
            Return _rowHelpCol
        End Get
        Set(ByVal value As Integer)
            _rowHelpCol = value
        End Set
    End Property


    <XmlArray("ShowRanges"), XmlArrayItem("ShowRange")> Public Property ShowRanges() As Collections.ObjectModel.Collection(Of String)
        Get
            Return _showRanges
        End Get
        Set(ByVal value As Collections.ObjectModel.Collection(Of String))
            _showRanges = value
        End Set
    End Property
    <XmlArrayItem("PublishHideRange"), XmlArray("PublishHideRanges")> Public Property PublishHideRanges() As Collections.ObjectModel.Collection(Of String)
        Get
            Return _publishHideRanges
        End Get
        Set(ByVal value As Collections.ObjectModel.Collection(Of String))
            _publishHideRanges = value
        End Set
    End Property

    <XmlElement("AppYearCols")> Public Property AppYearCols() As String
        Get
            Return _appYearCols
        End Get
        Set(ByVal value As String)
            _appYearCols = value
        End Set
    End Property
    <XmlElement("QuartersRulesCol")> Public Property QuartersRulesCol() As Integer
        Get
            Return _quartersRulesCol
        End Get
        Set(ByVal value As Integer)
            _quartersRulesCol = value
        End Set
    End Property

    <XmlElement("QuarterlyCols")> Public Property QuarterlyCols() As String
        Get
            Return _quarterlyCols
        End Get
        Set(ByVal value As String)
            _quarterlyCols = value
        End Set
    End Property
    <XmlElement("RowIdCol")> Public Property RowIDCol() As Integer
        Get
            Return _rowIDCol
        End Get
        Set(ByVal value As Integer)
            _rowIDCol = value
        End Set
    End Property
    <XmlElement("LastSavedID")> Public Overrides Property LastSavedID() As String
        Get
            Return _lastSavedID
        End Get
        Set(ByVal value As String)
            _lastSavedID = value
        End Set
    End Property

    <XmlElement("ObjInsertRules")> Public Property ObjInsertRules() As Xml.XmlElement
        Get
            Return _objInsertRules
        End Get
        Set(ByVal value As Xml.XmlElement)
            _objInsertRules = value
        End Set
    End Property
#End Region
#Region "Methods"

''' <summary>
''' Writes the title to column 0, the ID to column 2 and the builder XML to column 17 of the row at
''' RowIndex; 17 is the column the loader's second pass parses. Other cells of the row are left as
''' they are. RowIndex must point at this definition's row, as GetTableDefinitions sets it, or
''' another row is overwritten.
''' </summary>
Public Overrides Sub SaveTableDefinition(ByVal workbook As IWorkbook)
 
        With Me
            Dim rangeItem As RangeItem = workbook.GetRangeItem("Table Definitions", .RowIndex, 0, False)
            rangeItem.Value = .Title
            workbook.SaveRangeItem(rangeItem, .RowIndex, 0)
            rangeItem = workbook.GetRangeItem("Table Definitions", .RowIndex, 2, False)
            rangeItem.Value = .ID
            workbook.SaveRangeItem(rangeItem, .RowIndex, 2)

            rangeItem = workbook.GetRangeItem("Table Definitions", .RowIndex, 13, False)
            ' The builder XML carries only PAVObject, PAVNumber and GroupID; loading rebuilds the
            ' other properties from the row cells.
            rangeItem.Value = ClassicTableDefinition.BuilderXML.Serialize(Me)
            workbook.SaveRangeItem(rangeItem, .RowIndex, 17)

        End With
    End Sub


Public Overrides sub RemoveTableDefinition(ByVal workbook As IWorkbook)
       Debug.Assert(False, "Warning: This is a Stub. Do not remove unless absolutely sure that it is not needed.")
    End Sub

''' <summary>
''' A row that throws while being read is left out of the result but stays in the sheet. The header
''' row only advances index, so each RowIndex matches its row position for SaveTableDefinition.
''' </summary>
Public Overrides Function GetTableDefinitions(ByVal workbook As IWorkbook) As TableDefinitions


        Dim results As New TableDefinitions
        Dim definition As ClassicTableDefinition = Nothing

        Dim isFirstRow As Boolean = True

        Dim index As Long = -1

        Dim tableDefinitionRows As ITableRange = workbook.GetRangeItem("Table Definitions", False)
        For Each row As IRow In tableDefinitionRows.Rows
            index += 1
            With row
                If isFirstRow Then
                    'We need to skip the header row
                    isFirstRow = False
                Else


                    Try
                        definition = New ClassicTableDefinition
                        ' Connects the definition's UpdateDataItem event to the workbook's
                        ' NotifyUpdateDataItem. The handler stays attached even if the row later
                        ' fails and the definition is not added.
                        AddHandler definition.UpdateDataItem, AddressOf workbook.NotifyUpdateDataItem
                        definition.Title = CStr(.Cells(0).Value)

                        definition.TitleOriginal = CStr(.Cells(0).Value)

                        definition.Worksheet = CStr(.Cells(1).Value)
                        definition.ID = CStr(.Cells(2).Value)

                        ' Column 3 holds comma-separated display range names.
                        definition.RangeNames = DelimitedStringToCollection(CStr(.Cells(3).Value), ",")


                        definition.DbRangeGroupName = CStr(.Cells(4).Value)
                        ' This must run before ReadLastSavedID and GetFormulaResets. Both depend
                        ' on the group range, and a bare fr_ formula reset takes DataRanges(0) as
                        ' its target.
                        definition.DataRanges = GetDataRanges(definition.DbRangeGroupName, workbook)

                        ' The ID is read through the row's own DbRangeGroupName.
                        definition.LastSavedID = definition.ReadLastSavedID(workbook)


                        definition.Views = StringToBoolean(CStr(.Cells(5).Value))

                        Dim fixedRows As Integer
                        Dim fixedCols As Integer


                        ' An unparsable FixedRows cell leaves the default of 0.
                        If Integer.TryParse(CStr(.Cells(6).Value), fixedRows) Then
                            definition.FixedRows = fixedRows
                        End If
                        ' Numeric text wins and its sign is dropped, so "-2" gives 2. Otherwise
                        ' the boolean case below applies, and any other text gives 0.
                        If Integer.TryParse(CStr(.Cells(7).Value), fixedCols) Then
                            definition.FixedCols = System.Math.Abs(fixedCols)
                        ElseIf StringToBoolean(CStr(.Cells(7).Value)) Then
                            'If the freeze panes is set, but the col freeze is not set numerically, set the fixed cols to 1
                            definition.FixedCols = 1
                        Else
                            definition.FixedCols = 0
                        End If
                        definition.InsertRows = StringToBoolean(CStr(.Cells(8).Value))
                        If Not .Cells(9).Value Is Nothing Then
                            'This was being done to handle a anomoly where the dup insert col was a boolean in some workbooks.
                            Dim value As String = .Cells(9).Value.ToString.ToLower()
                            ' Lower-casing makes "TRUE" and "True" match. True maps to column U,
                            ' empty or false maps to 0, and any other text is read as a column
                            ' letter.
                            Select Case value
                                Case "true"
                                    definition.DuplicateInsertCol = WorkbookColumnToNumber("U")
                                Case "", "false"
                                    definition.DuplicateInsertCol = 0
                                Case Else
                                    definition.DuplicateInsertCol = WorkbookColumnToNumber(CStr(.Cells(9).Value))
                            End Select
                        Else
                            definition.DuplicateInsertCol = WorkbookColumnToNumber(CStr(.Cells(9).Value))
                        End If
                        definition.SortRows = StringToBoolean(CStr(.Cells(10).Value))
                        definition.PrintCols = CStr(.Cells(11).Value)


                        definition.AppCols = CStr(.Cells(12).Value)
                        definition.HelpID = CStr(.Cells(13).Value)
                        ' Column 14's displayed value lists this table's hide ranges. Its formula,
                        ' when present, is what triggers building the unhide list from the
                        ' formulas in columns 26 and 27.
                        definition.HideRanges = DelimitedStringToCollection(CStr(.Cells(14).Value), ",")
                        If Not .Cells(14).Formula Is Nothing Then


                            'Parse the hide ranges out of the Ranges_HideRows and Ranges_HideCols
                            'You need to determine which ranges are in the range hide columns and the range hide rows
                            Dim allHideRows As Collections.ObjectModel.Collection(Of String) = ParseForAllRangeNames(.Cells(26).Formula, "rowhide_")
                            Dim allHideColumns As Collections.ObjectModel.Collection(Of String) = ParseForAllRangeNames(.Cells(27).Formula, "colhide_")
                            ' When column 14 has no formula, UnHideRanges keeps its empty default.
                            definition.UnHideRanges = CreateUnhideRanges(definition.HideRanges, allHideRows, allHideColumns)
                        End If
                        definition.LinkedTables = DelimitedStringToCollection(CStr(.Cells(16).Value), ",")

                        definition.PublishHideRanges = DelimitedStringToCollection(CStr(.Cells(19).Value), ",")
                        definition.AppYearCols = CStr(.Cells(20).Value)

                        definition.InsertRulesCol = WorkbookColumnToNumber(CStr(.Cells(21).Value))
                        ' Only a result of 0 from column 21 is replaced. When InsertRows is false,
                        ' 0 is kept.
                        If definition.InsertRows AndAlso definition.InsertRulesCol = 0 Then
                            definition.InsertRulesCol = 20
                        End If
                        definition.QuartersRulesCol = WorkbookColumnToNumber(CStr(.Cells(22).Value))

                        definition.RowHelpCol = WorkbookColumnToNumber(CStr(.Cells(23).Value))

                        definition.RowIDCol = WorkbookColumnToNumber(CStr(.Cells(24).Value))

                        ' This reads after DataRanges is filled. If deserializing the
                        ' formula-reset XML throws, the Catch below receives it and the whole row
                        ' is dropped from results.
                        definition.FormulaResets = GetFormulaResets(CStr(.Cells(15).Value), definition)

                        ' Sheets with 30 columns or fewer have no alternate-view text column, so these
                        ' definitions keep a group ID of Nothing and never join a group.
                        If tableDefinitionRows.Columns.Count > 30 Then
                            definition.AlernateViewGroupID = CStr(.Cells(29).Value)
                            definition.Text = CStr(.Cells(30).Value)

                        End If

                        ' index counts the header too, so the first definition row gets 1.
                        definition.RowIndex = index
                        ' Every loaded definition starts out protected.
                        definition.Protection = True

                        results.Add(definition)

                    Catch ex As Exception
                        ' do nothing.  Table definitions are parsed and not removed if it 
                        ' does not conform to the builder definition format.
                    End Try


                End If
            End With
        Next
        ' This pass runs only after every row is loaded, because DeterminePAVProperties, reached
        ' through Parse, looks up related IDs in results. The header row is visited too, but it is
        ' parsed only if its column 2 matches a loaded ID.
        For Each row As IRow In tableDefinitionRows.Rows
            With row
                Try
                    If results.Contains(.Cells(2).Value) Then
                        ' Column 17 holds the builder XML written by SaveTableDefinition. An empty
                        ' cell makes Parse derive the PAV settings from the ID instead.
                        Dim xml As String = CStr(.Cells(17).Value)
                        ClassicTableDefinition.BuilderXML.Parse(xml, results.Item(.Cells(2).Value), results)
                    End If
                Catch ex As Exception
                    ' do nothing.  Table definitions are parsed and not removed if it 
                    ' does not conform to the builder definition format.
                End Try

            End With
        Next

        ' add tabbed table definitions
        results = GenerateAlternateViews(results)
        Return results
    End Function

    ''' <summary>
    ''' Groups the definitions that have both a group ID and non-empty Text. The first member of a
    ''' group creates the collection and registers it in the dictionary, and later members with the
    ''' same ID are added to that same collection. Example: three definitions with group "G" share
    ''' one collection holding all three, and each one's AlternateViews points at it. The input
    ''' collection is returned with its membership and order unchanged.
    ''' </summary>
    Private Function GenerateAlternateViews(ByVal tableDefinitions As TableDefinitions) As TableDefinitions
        Dim alternateViewGroups As New Generic.Dictionary(Of String, TableDefinitions)
        For Each tableDefinition As ClassicTableDefinition In tableDefinitions
            ' Text <> "" is also False for Nothing, because VB compares Nothing as an empty
            ' string.
            If Not tableDefinition.AlernateViewGroupID Is Nothing AndAlso tableDefinition.Text <> "" Then
                Dim alternateViews As IAlternateViewCollection

                If alternateViewGroups.ContainsKey(tableDefinition.AlernateViewGroupID) Then
                    alternateViews = alternateViewGroups.Item(tableDefinition.AlernateViewGroupID)
                Else
                    alternateViews = New TableDefinitions
                    alternateViews.AlernateViewGroupID = tableDefinition.AlernateViewGroupID
                    alternateViewGroups.Add(alternateViews.AlernateViewGroupID, alternateViews)
                End If

                alternateViews.Add(tableDefinition)

                tableDefinition.AlternateViews = alternateViews

            End If
        Next
        Return tableDefinitions
    End Function


  ''' <summary>
  ''' A positive rowAdjustment inserts that many rows and a negative one removes Math.Abs of it, so
  ''' -3 removes 3. Zero matches neither case and changes nothing.
  ''' </summary>
  Public Overrides Sub AdjustRowsStrategy(rangeItem As Renvetro.Tables.RangeItem, ByVal rowAdjustment As Integer, tableDefinition As IDefinition, ByVal workbook As Renvetro.Tables.IWorkbook)
        Dim rngRefIns As String
        Dim rngRefDel As String

        Select Case rowAdjustment
          Case Is > 0 'Insert Row
            ' InsertRows receives the count as its own argument, while RemoveRows below gets the
            ' count only through the reference it is given.
            rngRefIns = workbook.GetRangeReference(rangeItem.ID, 0, 0, 1, 0)
            workbook.InsertRows(rngRefIns, rowAdjustment)

        Case Is < 0 'Remove Row
            rngRefDel = workbook.GetRangeReference(rangeItem.ID, 1, 0, math.Abs(rowAdjustment), 0)
            Workbook.RemoveRows(rngRefDel)
        End Select
    End Sub

    ''This function reads the Formulas Reset cell in each range.
    'Then this function will create a collection of FormulaResetDefinition items.
    Private Function GetFormulaResets(ByVal formulaResetsXML As String, ByVal tableDef As ClassicTableDefinition) As FormulaResets
        ' Accepts two forms. A bare range name starting with fr_ (any case) becomes one item that
        ' targets the first data range. XML starting with <formularesets has its lower-camel
        ' element names recapitalized. Anything else, Nothing, or an fr_ name with no data ranges
        ' yields an empty collection.
        Dim myFormulaResets As New FormulaResets()

        Try
            If formulaResetsXML Is Nothing Then Return myFormulaResets
            formulaResetsXML = formulaResetsXML.Trim()

            ' Example: "FR_totals" with DataRanges {"d1","d2"} becomes a single item from
            ' FR_totals to d1, serialized inside a FormulaResets wrapper.
            If formulaResetsXML.ToLower.StartsWith("fr_") Then
                If Not tableDef.DataRanges Is Nothing _
                    AndAlso tableDef.DataRanges.Count > 0 Then

                    Dim formulaReset As New FormulaResetItem
                    formulaReset.FormulaResetRange = formulaResetsXML
                    formulaReset.TargetRange = tableDef.DataRanges.Item(0)
                    formulaResetsXML = "<FormulaResets>" & formulaReset.Serialize() & "</FormulaResets>"
                Else
                    Return myFormulaResets
                End If
            ElseIf formulaResetsXML.ToLower.StartsWith("<formularesets") Then
                ' String.Replace is case-sensitive, so only the exact spellings formulaReset and
                ' targetRange change; "<formulaResets><formulaReset" becomes
                ' "<FormulaResets><FormulaReset".
                formulaResetsXML = formulaResetsXML.Replace("formulaReset", "FormulaReset")
                formulaResetsXML = formulaResetsXML.Replace("targetRange", "TargetRange")
            Else
                Return myFormulaResets
            End If
        Catch
            Return myFormulaResets
        End Try

        ' Deserialize runs outside the Try, so an exception from it passes to the caller.
        myFormulaResets.Deserialize(formulaResetsXML)
        Return myFormulaResets
    End Function


    'This function names of the rangeGroup referneces the actual DB entities.
    ' This goes out the the dataWorkSheet and reads the rangeGroup names
    Private Function GetDataRanges(ByVal dataRangeGroupName As String, ByVal workbook As IWorkbook) As Collections.ObjectModel.Collection(Of String)

        ' The first row of the group range is skipped. Each later row adds the text of every cell,
        ' left to right, blanks included; for example, rows [id], [a, b], [c] give {a, b, c}. A
        ' blank name returns an empty collection, and an exception returns whatever was collected
        ' before it.
        Dim results As New Collections.ObjectModel.Collection(Of String)
        Dim isFirst As Boolean = True
        If dataRangeGroupName Is Nothing OrElse dataRangeGroupName.Trim() = "" Then
        Else
            Dim dataRanges As ITableRange = Nothing
            ' Should either return a group entity or send an erro message
            Try
                dataRanges = workbook.GetRangeItem(dataRangeGroupName, False)

                If Not dataRanges Is Nothing Then

                    For Each row As Row In dataRanges.Rows
                        If isFirst Then
                            isFirst = False
                        Else
                            For Each dataCell As Cell In row.Cells
                                results.Add(dataCell.Text)


                            Next
                        End If
                    Next
                End If

            Catch
            End Try

        End If

        Return results
    End Function

    'This reads the ID from the database cell that is associated with the table definitions grouping.
    Public Overrides Function ReadLastSavedID(ByVal workbook As IWorkbook) As String
        ' Returns the first cell of the first row of the DbRangeGroupName range, the row
        ' GetDataRanges skips. A blank group name, a missing range or any exception gives the
        ' empty string.
        Dim dataRanges As ITableRange = Nothing
        Dim results As String = ""
        If DbRangeGroupName Is Nothing OrElse DbRangeGroupName.Trim() = "" Then
        Else
            ' Should either return a group entity or send an error message
            Try
                dataRanges = workbook.GetRangeItem(DbRangeGroupName, False)
                If Not dataRanges Is Nothing Then
                    results = CStr(dataRanges.Rows(0).Cells(0).Value)
                End If

            Catch ex As Exception
                ' do nothing. 
            End Try
        End If
        Return results
    End Function


    Public Overrides Sub SaveLastSavedID(ByVal workbook As IWorkbook)
        Dim dataRanges As ITableRange = Nothing
        ' Locked-cell overwriting is turned on only for this write, so the ID cell can be changed,
        ' and is restored afterwards. Because the Catch swallows errors, the restore also runs
        ' when the write fails.
        Dim originalOverwrite As Boolean = workbook.OverwriteLockedCells
        workbook.OverwriteLockedCells = True
        If DbRangeGroupName Is Nothing OrElse DbRangeGroupName.Trim() = "" Then
        Else
            ' Should either return a group entity or send an erro message
            Try
                dataRanges = workbook.GetRangeItem(DbRangeGroupName, False)
                dataRanges.Rows(0).Cells(0).Value = LastSavedID
                ' After changing only its first cell, writes back the group range anchored at row
                ' 0, column 0.
                workbook.SaveRangeItem(dataRanges, 0, 0)
            Catch ex As Exception
                ' do nothing. 
            End Try

        End If
        workbook.OverwriteLockedCells = originalOverwrite
    End Sub


    ''' <summary>
    ''' Only spreadsheet views are handled; any other view type is left untouched.
    ''' </summary>
    Public Overrides Sub Display(ByVal tableView As IDisplayTable)
        Try
            If TypeOf tableView Is ISpreadsheetView Then
                Dim spreadsheetTableView As ISpreadsheetView = CType(tableView, ISpreadsheetView)
                With spreadsheetTableView.DisplaySpreadsheetTable
                    ' FixedRows and FixedCols serve only as the index of the FreezePanes property,
                    ' and the workbook's UseFreezePanes flag is the value assigned.
                    .DisplayRangeNames = Me.RangeNames
                    .HideRangeNames = Me.HideRanges
                    .UnHideRangeNames = Me.UnHideRanges

                    .ShowTabs = False

                    'Im sure that this set of code is throwing an exeption and therefore inhibiting the
                    'ability to place freeze panes in the middle of the worksheet
                    'changes to this part of the code may intoduce regesions in the handling of the frozen rows.
                    'so perform unit tests on the freeze panes when making changes here.
                    .FreezePanes(FixedRows, FixedCols) = spreadsheetTableView.SpreadsheetModel.CurrentWorkbook.UseFreezePanes
                    

                    ' Every classic definition leaves contents unprotected and marks the table as
                    ' not user-added.
                    .ProtectContents = False

                    .IsUserAdded = False

                End With

                ' The row-level strategy is built from RowHelpCol and InsertRulesCol, so the
                ' default of 20 that loading gives InsertRulesCol takes effect here.
                spreadsheetTableView.RowLevelSupportStrategy = spreadsheetTableView.CreateRowLevelSupportStrategy(RowHelpCol, InsertRulesCol)
                spreadsheetTableView.RowHelpIdDefault = HelpID
                ' Headings and gridlines follow the current workbook's settings, not anything
                ' stored on the definition.
                spreadsheetTableView.ShowHeadings = spreadsheetTableView.SpreadsheetModel.CurrentWorkbook.ShowHeadings
                spreadsheetTableView.ShowGridlines = spreadsheetTableView.SpreadsheetModel.CurrentWorkbook.ShowGridlines
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Checks the name against this definition's display range names through the spreadsheet table.
    ''' For any other view type the function ends without a Return and so yields False, the Boolean
    ''' default.
    ''' </summary>
    Public Overrides Function ContainsNamedRange(ByVal tableView As IDisplayTable, ByVal name As String) As Boolean
        If TypeOf tableView Is ISpreadsheetView Then
            Dim spreadsheetView As ISpreadsheetView = CType(tableView, ISpreadsheetView)
            Return spreadsheetView.DisplaySpreadsheetTable.ContainsNamedRange(name, Me.RangeNames)
        End If
    End Function


    Private Function CreateUnhideRanges(ByVal hideRanges As Collections.ObjectModel.Collection(Of String), ByVal allHideRows As Collections.ObjectModel.Collection(Of String), ByVal allHideColumns As Collections.ObjectModel.Collection(Of String)) As Collections.ObjectModel.Collection(Of String)
        ' Removes this table's own hide ranges from the full row and column lists, in place, then
        ' returns what is left with row names before column names. Example: hideRanges
        ' {rowhide_a}, allHideRows {rowhide_a, rowhide_b} and allHideColumns {colhide_c} give
        ' {rowhide_b, colhide_c}. Collection.Remove drops only the first match, so a name listed
        ' twice in a full list remains once.
        Dim unHideRanges As New Collections.ObjectModel.Collection(Of String)
        Try
            If Not hideRanges Is Nothing AndAlso hideRanges.Count > 0 Then
                For Each rangeName As String In hideRanges
                    If Not allHideRows Is Nothing AndAlso allHideRows.Contains(rangeName) Then
                        allHideRows.Remove(rangeName)
                    End If
                    If Not allHideColumns Is Nothing AndAlso allHideColumns.Contains(rangeName) Then
                        allHideColumns.Remove(rangeName)

                    End If

                Next

            End If

            If Not allHideRows Is Nothing Then
                For Each rangename As String In allHideRows
                    unHideRanges.Add(rangename)

                Next
            End If
            If Not allHideColumns Is Nothing Then
                For Each rangename As String In allHideColumns
                    unHideRanges.Add(rangename)
                Next
            End If

        Catch
        End Try
        Return unHideRanges
    End Function

#End Region

    ''' <summary>
    ''' Reads and writes the builder XML block stored in column 17 of a definition row.
    ''' </summary>
    Private Class BuilderXML

        ''' <summary>
        ''' For a PAV object with tbPlannedYear2 and group g, the output is
        ''' &lt;builderDef&gt;&lt;pavObject&gt;True&lt;/pavObject&gt;&lt;pavNumber&gt;100&lt;/pavNumber&gt;&lt;groupID&gt;g&lt;/groupID&gt;&lt;/builderDef&gt;.
        ''' CStr of a Boolean writes True or False, which Parse passes to StringToBoolean.
        ''' </summary>
        Public Shared Function Serialize(ByVal tableDefinition As ClassicTableDefinition) As String
            Dim result As String = "<builderDef>"
            result = result & "<pavObject>" & CStr(tableDefinition.PAVObject) & "</pavObject>"
            result = result & "<pavNumber>" & CStr(CInt(tableDefinition.PAVNumber)) & "</pavNumber>"
            result = result & "<groupID>" & tableDefinition.GroupID & "</groupID>"
            result &= "</builderDef>"
            Return result
        End Function

        ''' <summary>
        ''' Empty input derives the PAV settings from the ID and, when DuplicateInsertCol is set,
        ''' builds an insert-rules element from it. Otherwise the XML is loaded and each known child
        ''' element sets one property, with unknown names ignored. In both paths QuarterlyCols is
        ''' then set for PAV objects.
        ''' </summary>
        Public Shared Sub Parse(ByVal builderFormatXML As String, ByVal tableDefinition As ClassicTableDefinition, ByVal tableDefinitions As TableDefinitions)
            Dim element As Xml.XmlElement
            Dim document As Xml.XmlDocument
            If builderFormatXML = "" Then
                DeterminePAVProperties(tableDefinition, tableDefinitions)
                If tableDefinition.DuplicateInsertCol <> 0 Then
                    document = New Xml.XmlDocument
                    ' Example: a DuplicateInsertCol of 21 gives <duplicateInsertRules col= "21">
                    ' as the document element.
                    document.LoadXml("<duplicateInsertRules col= """ & CStr(tableDefinition.DuplicateInsertCol) & """></duplicateInsertRules>")
                    element = document.DocumentElement
                    tableDefinition.ObjInsertRules = element
                End If
            Else
                document = New Xml.XmlDocument
                ' With no resolver, LoadXml does not fetch external DTDs or entities referenced by
                ' the stored text.
                document.XmlResolver = Nothing
                Try
                    document.LoadXml(builderFormatXML)
                    Dim builderDef As Xml.XmlElement = CType(document.SelectSingleNode("/builderDef"), Xml.XmlElement)
                    ' The loop variable is typed XmlElement, so a text or comment child raises a
                    ' cast error, and a missing builderDef root fails here too. The Catch then
                    ' ends the loop, and properties from later children keep their values.
                    For Each element In builderDef.ChildNodes
                        Select Case element.Name
                            Case "pavObject"
                                tableDefinition.PAVObject = StringToBoolean(element.InnerText)
                            Case "pavNumber"
                                ' The stored integer is cast directly, so 100 gives
                                ' tbPlannedYear2. A number outside the enum is kept as it is.
                                tableDefinition.PAVNumber = CType(Convert.ToInt32(element.InnerText), TableDataEnum)
                            Case "groupID"
                                tableDefinition.GroupID = element.InnerText
                            Case "insertRulesCol"
                                tableDefinition.InsertRulesCol = Convert.ToInt32(element.InnerText)
                            Case "rowHelpCol"
                                tableDefinition.RowHelpCol = Convert.ToInt32(element.InnerText)
                            Case "duplicateInsertRules"
                                tableDefinition.ObjInsertRules = element
                        End Select
                    Next
                Catch ex As Exception
                End Try
            End If

            ' tbNotDefined, or any value not listed, leaves QuarterlyCols unchanged.
            If tableDefinition.PAVObject Then
                Select Case tableDefinition.PAVNumber
                    Case TableDataEnum.tbPlanned
                        tableDefinition.QuarterlyCols = "E,H,K,N"
                    Case TableDataEnum.tbPlannedYear2
                        tableDefinition.QuarterlyCols = "S,V,Y,AB"
                    Case TableDataEnum.tbActual
                        tableDefinition.QuarterlyCols = "CR,CU,CX,DA"
                    Case TableDataEnum.tbVariance
                        tableDefinition.QuarterlyCols = "DK,DN,DQ,DT"
                End Select
            End If
        End Sub

        ''' <summary>
        ''' The third character of the ID (index 2) acts as a switch: if it is not "0", the
        ''' definition is a PAV object. If it is "0", the second character (Mid is 1-based) is
        ''' replaced by "4", then by "2", and the definition is a PAV object when either related ID
        ''' is in the loaded set. Example: "X10A" is checked as "X40A", then as "X20A". An ID
        ''' shorter than three characters throws, and the second loading pass's Catch absorbs it.
        ''' </summary>
        Private Shared Sub DeterminePAVProperties(ByVal tableDefinition As ClassicTableDefinition, ByVal tableDefinitions As TableDefinitions)
            Dim tableID As String = tableDefinition.ID
            Dim relatedID As String
            If tableID.Substring(2, 1) = "0" Then
                relatedID = tableID
                Mid(relatedID, 2, 1) = "4"
                If tableDefinitions.Contains(relatedID) Then
                    tableDefinition.PAVObject = True
                Else
                    Mid(relatedID, 2, 1) = "2"
                    tableDefinition.PAVObject = tableDefinitions.Contains(relatedID)
                End If
            Else
                tableDefinition.PAVObject = True
            End If

            If tableDefinition.PAVObject Then
                ' The second display range becomes the monthly column range only when at least two
                ' exist.
                If tableDefinition.RangeNames.Count > 1 Then
                    tableDefinition.PAVMonthlyColumnRange = tableDefinition.RangeNames(1)
                End If
                ' The second character picks the data kind: "X40A" gives tbPlannedYear2 and "X10A"
                ' gives tbActual. Any other character gives tbPlanned.
                Select Case tableDefinition.ID.Substring(1, 1)
                    Case "1"
                        tableDefinition.PAVNumber = TableDataEnum.tbActual
                    Case "2"
                        tableDefinition.PAVNumber = TableDataEnum.tbVariance
                    Case "4"
                        tableDefinition.PAVNumber = TableDataEnum.tbPlannedYear2
                    Case Else
                        tableDefinition.PAVNumber = TableDataEnum.tbPlanned
                End Select
            End If
        End Sub
    End Class

    Public Enum MonthlyViewsEnum As Integer
        FullColumns = 0
        FirstYear = 1
        YearsOnly = 2
        PlanningFocus = 3
    End Enum

    ''' <summary>
    ''' tbPlannedYear2 is 100 rather than 4. Builder XML stores these numbers, so changing one
    ''' changes how previously saved pavNumber values are read back.
    ''' </summary>
    Public Enum TableDataEnum As Integer
        tbNotDefined = 0
        tbPlanned = 1
        tbActual = 2
        tbVariance = 3
        tbPlannedYear2 = 100
    End Enum
End Class
End Namespace
