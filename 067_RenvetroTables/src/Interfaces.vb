Imports Renvetro.Common
Imports Renvetro.Data.Styles
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports Renvetro.Tables.Definitions
Imports Renvetro.Editor
Imports Renvetro.Views

''' <summary>
    ''' Defines a table cell object
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
<CLSCompliant(True)> Public Interface ICell
    ''' <summary>
    ''' Value is untyped, while the ColumnNNN accessors on IRow are strings. Only NumberFormatId and
    ''' StyleId are settable; NumberFormat, LongNumberFormat and Style are read-only, so a cell's
    ''' format or style is changed through its ID.
    ''' </summary>
    Property Value() As Object
    Property Formula() As String
    Property NumberFormatId() As String
    ReadOnly Property NumberFormat() As NumberFormatItem
    ReadOnly Property LongNumberFormat() As NumberFormatItem
    Property StyleId() As String
    ReadOnly Property Style() As StyleItem
    Function Serialize() As String
    Sub Deserialize(ByVal serializedData As String)
    ''' <summary>
    ''' IRow, ICellCollection and IRowCollection declare these same two events with identical
    ''' signatures; a signature change has to be made in all four contracts.
    ''' </summary>
    Event GetStyle(ByVal sender As Object, ByVal e As GetStyleEventArgs)
    Event GetNumberFormat(ByVal sender As Object, ByVal e As GetNumberFormatEventArgs)
End Interface

''' <summary>
''' Represnts a collection of ICellCollection
''' </summary>
''' <remarks>
''' Represnts a collection of ICellCollection
''' </remarks>
<CLSCompliant(True)> Public Interface ICellCollection
    Inherits ICollection
#Region "Proeprties"
    Default Property Item(ByVal index As Integer) As ICell
#End Region

#Region "Events"
    Event GetStyle(ByVal sender As Object, ByVal e As GetStyleEventArgs)
    Event GetNumberFormat(ByVal sender As Object, ByVal e As GetNumberFormatEventArgs)
#End Region

#Region "Methods"
    ''' <summary>
    ''' The parameterless Add returns a cell; the other Add takes a cell the caller already holds
    ''' and returns nothing.
    ''' </summary>
    Overloads Function Add() As ICell
    Overloads Sub Add(ByVal item As ICell)

    Overloads Sub Remove(ByVal itemPosition As Integer)
    Overloads Sub Remove(ByVal cell As ICell)

    ''' <summary>
    ''' Each insert overload returns an ICell, placed by reference cell or by index. An Integer
    ''' argument binds to the index form and an ICell to the reference form, by static type.
    ''' </summary>
    Function InsertBefore(ByVal refItem As ICell) As ICell
    Function InsertAfter(ByVal refItem As ICell) As ICell

    Function InsertBefore(ByVal index As Integer) As ICell
    Function InsertAfter(ByVal index As Integer) As ICell

    Function GetIndex(ByVal refCell As ICell) As Integer
#End Region
End Interface

''' <summary>
''' ICellFormat
''' </summary>
''' <remarks>
''' </remarks>
Public Interface ICellFormat
    Property Number() As String
End Interface

<CLSCompliant(True)> Public Interface IColumnCollection
    Inherits ICollection
#Region "Properties"
    Default Property Item(ByVal index As Integer) As IColumn
#End Region

#Region "Methods"
    Overloads Function Add() As IColumn
    Overloads Sub Add(ByVal item As IColumn)
    Overloads Sub Remove(ByVal itemPosition As Integer)
    Overloads Sub Remove(ByVal column As IColumn)

    Function Serialize() As String
    Sub Deserialize(ByVal serializedData As String)

    Function GetIndex(ByVal refColumn As IColumn) As Integer
    ''' <summary>
    ''' Widths come back as strings in a Collection(Of String), not as numbers; parse them before
    ''' doing arithmetic.
    ''' </summary>
    Function GetWidthPercents() As Collection(Of String)
    ''' <summary>
    ''' Column labels come back as an IRow, so they carry Cells, Serialize and the formatting
    ''' members of a data row.
    ''' </summary>
    Function GetColumnLabels() As IRow
    Function InsertBefore(ByVal index As Integer) As IColumn
    Function InsertAfter(ByVal index As Integer) As IColumn
#End Region
End Interface

''' <summary>
''' IDisplayTable
''' </summary>
''' <remarks>
''' IDisplayTable
''' </remarks>
<CLSCompliant(True)> Public Interface IDisplayTable
#Region "Methods"
    ''' <summary>
    ''' ISpreadsheetView inherits this contract, so every spreadsheet view must implement Display.
    ''' </summary>
    Sub Display(ByVal tableDefinition As Renvetro.Tables.Definitions.TableDefinition)
#End Region
End Interface

<CLSCompliant(True)> Public Interface IRowCollection
    Inherits ICollection
#Region "Properties"
    Default Property Item(ByVal index As Integer) As IRow

    ''' <summary>
    ''' Gets or sets whether a newRowButton
    ''' object is allowed to insert new rows.
    ''' </summary>
    Property AllowInsertRows() As Boolean

    ''' <summary>
    ''' Gets or sets whether a newRowButton
    ''' object is allowed to remove rows.
    ''' </summary>
    Property AllowRemoveRows() As Boolean

#End Region

#Region "Methods"
    Overloads Function Add() As IRow
    Overloads Sub Add(ByVal item As IRow)

    Property MinimumRowCount() As Integer
    Overloads Sub Remove(ByVal itemPosition As Integer)
    Overloads Sub Remove(ByVal row As IRow)

    ''' <summary>
    ''' The one-argument insert forms return an IRow; the two-argument forms take the row to place
    ''' and return nothing.
    ''' </summary>
    Function InsertBefore(ByVal refRow As IRow) As IRow
    Function InsertAfter(ByVal refRow As IRow) As IRow

    Sub InsertBefore(ByVal newRow As IRow, ByVal refRow As IRow)
    Sub InsertAfter(ByVal newRow As IRow, ByVal refRow As IRow)

    Function InsertBefore(ByVal index As Integer) As IRow
    Function InsertAfter(ByVal index As Integer) As IRow

    Sub InsertBefore(ByVal newRow As IRow, ByVal index As Integer)
    Sub InsertAfter(ByVal newRow As IRow, ByVal index As Integer)

    Function Serialize() As String
    Sub Deserialize(ByVal serializedData As String)

    Function GetIndex(ByVal refRow As IRow) As Integer
    Function GetSelectedRows(ByVal rowNumbers As Integer()) As IRowCollection
    Function GetSelectedRows(ByVal rowNumbers As Integer(), ByVal selectedRows As IRowCollection) As IRowCollection
    ''' <summary>
    ''' ClearCellsWithFormulasEvent
    ''' </summary>
    ''' <param name="sender">sender</param>
    ''' <remarks>
    ''' ClearCellsWithFormulasEvent
    ''' </remarks>
    Event ClearCellsWithFormulasEvent(ByVal sender As Object)

    ''' <summary>
    ''' ClearCellsWithFormulasEvent above passes only the sender, so its handlers take no EventArgs
    ''' argument, unlike RowChanged.
    ''' </summary>
    Sub ClearCellsWithFormulas()
    Sub Clear()

#End Region

#Region "Events"
    Event RowChanged(ByVal sender As Object, ByVal e As RowChangedEventArgs)
    Event GetStyle(ByVal sender As Object, ByVal e As GetStyleEventArgs)
    Event GetNumberFormat(ByVal sender As Object, ByVal e As GetNumberFormatEventArgs)
#End Region
End Interface

<CLSCompliant(True)> Public Interface IRow
#Region "Properties"
    ''' <summary>
    ''' Cells has a setter, so a caller can replace a row's whole cell collection, not only edit its
    ''' cells.
    ''' </summary>
    Property Cells() As ICellCollection

    'Is HIdden
    Property IsHidden() As Boolean
    '' Added the css stuff
    Property ClassStyleID() As String

    ''' <summary>
    ''' Relationship Instruction or "Rule"
    ''' For populating Relationships...
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>
    ''' Relationship Instruction
    ''' </remarks>
    Property Instruction() As String
#End Region

#Region "Methods"
    Function Serialize() As String
    Sub Deserialize(ByVal serializedData As String)
    Event GetStyle(ByVal sender As Object, ByVal e As GetStyleEventArgs)
    Event GetNumberFormat(ByVal sender As Object, ByVal e As GetNumberFormatEventArgs)
    Sub ApplyFormat(ByVal refRow As IRow)
#End Region

#Region "Column Accessors"

    ''' <summary>
    ''' Named accessors are 1-based and zero-padded to three digits: Column010 is the tenth and
    ''' Column105 is the last, so a 106th column has no named property and Cells is the route to it.
    ''' </summary>
    Property Column001() As String
    Property Column002() As String
    Property Column003() As String
    Property Column004() As String
    Property Column005() As String
    Property Column006() As String
    Property Column007() As String
    Property Column008() As String
    Property Column009() As String
    Property Column010() As String
    Property Column011() As String
    Property Column012() As String
    Property Column013() As String
    Property Column014() As String
    Property Column015() As String
    Property Column016() As String
    Property Column017() As String
    Property Column018() As String
    Property Column019() As String
    Property Column020() As String
    Property Column021() As String
    Property Column022() As String
    Property Column023() As String
    Property Column024() As String
    Property Column025() As String
    Property Column026() As String
    Property Column027() As String
    Property Column028() As String
    Property Column029() As String
    Property Column030() As String
    Property Column031() As String
    Property Column032() As String
    Property Column033() As String
    Property Column034() As String
    Property Column035() As String
    Property Column036() As String
    Property Column037() As String
    Property Column038() As String
    Property Column039() As String
    Property Column040() As String
    Property Column041() As String
    Property Column042() As String
    Property Column043() As String
    Property Column044() As String
    Property Column045() As String
    Property Column046() As String
    Property Column047() As String
    Property Column048() As String
    Property Column049() As String
    Property Column050() As String
    Property Column051() As String
    Property Column052() As String
    Property Column053() As String
    Property Column054() As String
    Property Column055() As String
    Property Column056() As String
    Property Column057() As String
    Property Column058() As String
    Property Column059() As String
    Property Column060() As String
    Property Column061() As String
    Property Column062() As String
    Property Column063() As String
    Property Column064() As String
    Property Column065() As String
    Property Column066() As String
    Property Column067() As String
    Property Column068() As String
    Property Column069() As String
    Property Column070() As String
    Property Column071() As String
    Property Column072() As String
    Property Column073() As String
    Property Column074() As String
    Property Column075() As String
    Property Column076() As String
    Property Column077() As String
    Property Column078() As String
    Property Column079() As String
    Property Column080() As String
    Property Column081() As String
    Property Column082() As String
    Property Column083() As String
    Property Column084() As String
    Property Column085() As String
    Property Column086() As String
    Property Column087() As String
    Property Column088() As String
    Property Column089() As String
    Property Column090() As String
    Property Column091() As String
    Property Column092() As String
    Property Column093() As String
    Property Column094() As String
    Property Column095() As String
    Property Column096() As String
    Property Column097() As String
    Property Column098() As String
    Property Column099() As String
    Property Column100() As String
    Property Column101() As String
    Property Column102() As String
    Property Column103() As String
    Property Column104() As String
    Property Column105() As String

#End Region
End Interface


<CLSCompliant(True)> Public Interface IColumn
    Property Width() As Double
    Property WidthInChars() As Double
    Property IsHidden() As Boolean
    Property ColumnLabel() As String
End Interface

''' <summary>
''' ISpreadsheetModel
''' </summary>
''' <remarks>
''' ISpreadsheetModel
''' </remarks>
<CLSCompliant(True)> Public Interface ISpreadsheetModel
    Inherits IDisposable

#Region "Methods"
    ''' <summary>
    ''' The model inherits IDisposable, so whoever creates it must dispose it.
    ''' </summary>
    Sub OpenWorkbook(ByVal id As String, ByVal fileName As String)
#End Region

#Region "Properties"
    Property Workbooks() As IWorkbookCollection
    Property CurrentWorkbook() As IWorkbook

    ''' <summary>
    ''' Typed as Object; a caller must cast it to the concrete engine type, and the contract gives
    ''' no compile-time check that the cast matches.
    ''' </summary>
    ReadOnly Property InternalImplementationObject() As Object
#End Region

#Region "Events"
    Event Refresh As System.EventHandler
    ''' <summary>
    ''' e is ByRef, so an implementation can replace the EventArgs object the caller passed, and the
    ''' caller sees the replacement.
    ''' </summary>
    Sub OnRefresh(ByVal sender As Object, ByRef e As System.EventArgs)
    Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
    Event AfterWorkbookLoad(sender As Object, e As EventArgs)
    Event ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)
    Sub OnProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)
    ''' <summary>
    ''' Handlers get the ID of the changed range as a plain string rather than in an EventArgs
    ''' object.
    ''' </summary>
    Event MakeDirty(ByVal sender As Object, ByVal rangeID As String)
#End Region
End Interface

''' <summary>
''' ISpreadsheetView
''' </summary>
''' <remarks>
'''
''' </remarks>
<CLSCompliant(True)> Public Interface ISpreadsheetView
    Inherits Renvetro.Editor.IEditorView, IDisplayTable

#Region " Properties "

    Overloads Property DisplaySpreadsheetTable() As IDisplaySpreadsheetTable

    '' Sets the spreadsheet view's underlying spreadsheet model
    Overloads Property SpreadsheetModel() As ISpreadsheetModel
    Property IsCurrentTableDirty() As Boolean
    Overloads ReadOnly Property RowHelpID() As String 'Returns the spreadsheets current rowHelpID
    Overloads ReadOnly Property RowLabel() As String
    Overloads ReadOnly Property RowIndex() As Integer
    Overloads Property RowHelpIdDefault() As String

    '' Returns the current rule (if any) for the table
    Overloads ReadOnly Property RowInsertRule() As String

#End Region

#Region "Methods"

    ''' <summary>
    ''' Set a RowLevelSupportStrategy.
    ''' </summary>
    ''' <value></value>
    ''' <remarks>
    ''' Documentation on property RowLevelSupportStrategy
    ''' </remarks>
    Property RowLevelSupportStrategy() As Object

    ''' <summary>
    ''' Both arguments are column numbers, one for the help column and one for the insert-rule
    ''' column. The result is Object, like the RowLevelSupportStrategy property, so it must be cast
    ''' before use.
    ''' </summary>
    Function CreateRowLevelSupportStrategy(ByVal helpColumn As Integer, ByVal insertRuleColumn As Integer) As Object

    ''' <summary>
    ''' My LastTableDefinition
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Property LastTableDefinition() As TableDefinition


#End Region

#Region "Methods"
    '' Returns the dispaly range if it is a value table (lookupTable etc) or
    '' If the active sheet is the table definition sheet it returns the active range
    Function GetActiveDBRangeItem() As RangeItem


    Sub SetTableDefinitionViewState(ByVal tableDefinitionViewState As ITableDefinitionViewState)
    Function GetTableDefinitionViewState() As ITableDefinitionViewState

#End Region


    Overloads Property ShowHeadings() As Boolean
    Overloads Property ShowGridlines() As Boolean

End Interface


''' <summary>
''' Represents a table in the spreadsheet interface.  The fields of this class
''' should be used to supply data to the spreadsheet interface via the RENVETROController,
''' not directly to the spreadsheet interface.
''' </summary>
''' <remarks>
'''
''' </remarks>
<CLSCompliant(True)> Public Interface ITableRange

#Region " Properties "

    ''' <summary>
    ''' Table Name
    ''' </summary>
    ''' <remarks>
    ''' The Table Name
    ''' </remarks>
    Property ID() As String


    ''' <summary>
    ''' My Columns
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Property Columns() As IColumnCollection

    ''' <summary>
    ''' My Rows
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Property Rows() As IRowCollection

    ''' <summary>
    ''' The Fixed Starting Row Index Location of the Out Going Table Range
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Property StartRow() As Integer

    ''' <summary>
    ''' The Fixed Starting Column Index Location of the Out Going Table Range
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Property StartColumn() As Integer

    '''<summary>
    ''' Gets/sets whether the CA_Table_Range can be edited.
    '''</summary>
    Property AllowEdit() As Boolean

    ''' <summary>
    ''' Styles
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Property Styles() As StyleCollection

#End Region

#Region "Methods"

    ''' <summary>
    ''' Creates a copy of this object.
    ''' </summary>
    ''' <returns>ITableRange</returns>
    ''' <remarks>
    ''' </remarks>
    Function Clone() As ITableRange

    ''' <summary>
    ''' Serialize My Self
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks>
    ''' </remarks>
    Function Serialize() As String

    ''' <summary>
    ''' Serialize My Self
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Sub Serialize(ByRef stream As System.IO.Stream)

    ''' <summary>
    ''' Serialized Data
    ''' </summary>
    ''' <param name="serializedData"></param>
    ''' <remarks>
    ''' </remarks>
    Sub Deserialize(ByVal serializedData As String)
    ''' <summary>
    ''' Deserialize reads from a string, an XmlElement or a Stream; a literal Nothing argument
    ''' matches all three alike and fails overload resolution, so cast it to the intended type.
    ''' </summary>
    Sub Deserialize(ByVal xmlElement As System.Xml.XmlElement)
    Sub Deserialize(ByVal stream As System.IO.Stream)

    ''' <summary>
    ''' Selection is exposed as row numbers here and as an IRowCollection through SelectedRows;
    ''' SetSelectedRows returns Object, so its result must be cast.
    ''' </summary>
    Function SetSelectedRows(ByVal rows As Integer()) As Object
    Function GetSelectedRows() As Integer()

    Property SelectedRows() As IRowCollection

#Region " Merge "

    ''' <summary>
    ''' Utilized to Merge the Current Object or Workflow Range with Another.
    ''' </summary>
    ''' <param name="rangeItem"></param>
    ''' <param name="action"></param>
    ''' <remarks>
    ''' </remarks>
    Sub Merge(ByVal rangeItem As ITableRange, ByVal action As TableRangeMergeAction, Optional ByVal lookupRows As RowCollection = Nothing)
    ''' <summary>
    ''' A four-argument call passes a lookup range; leave the fourth argument out and the call binds
    ''' to the overload below, whose lookupRows is optional.
    ''' </summary>
    Sub Merge(ByVal rangeItem As ITableRange, ByVal action As TableRangeMergeAction, ByVal labelsAction As TableRangeMergeLabelsAction, ByVal lookupRowRange As ITableRange)
    Sub Merge(ByVal rangeItem As ITableRange, ByVal action As TableRangeMergeAction, ByVal labelsAction As TableRangeMergeLabelsAction, Optional ByVal lookupRows As RowCollection = Nothing)

#End Region

#Region "Region Collapse"
    '''<summary>
    ''' Collapses the table range replacing the specified accounts with this single row.   Also operates on a
    ''' group of selected rows.
    '''</summary>
    Sub SumAndCollapseColumns(ByVal startColumn As Integer, ByVal endColumn As Integer, Optional ByVal dateLabel As String = Nothing)

    '''<summary>
    ''' Sums and inserts the totals into this row.
    '''</summary>
    Sub SumAndInsertTotalColumn(ByVal startColumn As Integer, ByVal endColumn As Integer)

#End Region

    ''' <summary>
    ''' Optional defaults are compiled into each caller, so changing the True default of ExactMatch
    ''' or the False default of SearchFormulas reaches a caller only after it is rebuilt.
    ''' </summary>
    Sub ReplaceValues(ByVal find As String, ByVal replacement As String, Optional ByVal ExactMatch As Boolean = True, Optional ByVal SearchFormulas As Boolean = False)

    ''' <summary>
    ''' Clear Cells with Formulas
    ''' </summary>
    ''' <remarks>
    ''' Clear Cells w/ Formulas
    ''' </remarks>
    Sub ClearCellsWithFormulas()

    ''' <summary>
    ''' My Remove Hidden Rows And Columns
    ''' </summary>
    ''' <remarks>
    ''' Remove Hidden Rows and Columns
    ''' </remarks>
    Sub RemoveHiddenRowsAndColumns()

    ''' <summary>
    ''' My Clear All Formats
    ''' </summary>
    ''' <remarks>
    ''' Clear All Formats and Custom formats
    ''' </remarks>
    Sub ClearAllFormats()

    ''' <summary>
    ''' My Clear Styles
    ''' </summary>
    ''' <remarks>
    ''' Clear Styles
    ''' </remarks>
    Sub ClearStyles()

    ''' <summary>
    ''' My Clear Number Formats
    ''' </summary>
    ''' <remarks>
    ''' Clear Number Formats
    ''' </remarks>
    Sub ClearNumberFormats()

    ''' <summary>
    ''' Validate all NUmber Formatted Cells in the Workflow range
    ''' </summary>
    ''' <param name="culture">The CultureInfo Object to Validate with</param>
    ''' <returns>True is valid. False is invalid</returns>
    ''' <remarks>
    ''' Used to validate when pasting values into cells.
    ''' </remarks>
    Function ValidateNumberFormats(ByVal culture As System.Globalization.CultureInfo) As Boolean

    ''' <summary>
    ''' Apply Culture to the Cell Values
    ''' </summary>
    ''' <remarks>
    ''' 
    ''' </remarks>
    Sub ApplyCultureToCellValues(ByVal culture As System.Globalization.CultureInfo)

#End Region

End Interface

''' <summary>
''' Values are implicit: Columns is 0 and Rows is 1. The RangeIsVisible indexer takes this type, so
''' reordering the members changes what any stored or cast value means.
''' </summary>
<CLSCompliant(True)> Public Enum ColumnsOrRows
    Columns
    Rows
End Enum

''' <summary>
''' IDisplaySpreadsheetTable - Summary description for IDisplaySpreadsheetTable.
''' </summary>
''' <remarks>
''' </remarks>
<CLSCompliant(True)> Public Interface IDisplaySpreadsheetTable

#Region "Properties"

    Property DisplayRangeNames() As Collection(Of String)
    Property DisplayWorksheet() As String
    Property HideRangeNames() As Collection(Of String)
    Property UnHideRangeNames() As Collection(Of String)
#End Region

#Region "Methods"

    ''' <summary>
    ''' set the active range and scroll it into view
    ''' </summary>
    ''' <param name="reference"></param>
    ''' <remarks>
    ''' </remarks>
    Overloads Sub SetActiveRange(ByVal reference As String)

    ''' <summary>
    ''' Activate a named range in display worksheet if the named range exists
    ''' </summary>
    ''' <param name="reference">name of a range</param>
    ''' <returns>Boolean</returns>
    ''' <remarks>
    ''' Activate a named range in display worksheet if the named range exists
    ''' </remarks>
    Overloads Function SetActiveRange(ByVal reference As String, ByVal rowOffset As Integer, ByVal colOffset As Integer) As Boolean


    '' Freeze the specified number of rows and columns
    ''' <summary>
    '''     Gets or sets a value as to whether the pane is frozen or not.
    '''          In addition, allows setting the freeze for X rows and Y columns and enables you to
    '''           set the top visible row.
    ''' </summary>
    Overloads Property FreezePanes(ByVal rowsFrozen As Integer, ByVal columnsFrozen As Integer) As Boolean


    ''' <summary>
    '''     Gets or sets a value as to whether the pane is frozen or not.
    ''' </summary>
    Overloads Property FreezePanes() As Boolean


    '' Shows/hides the tabs based on the passed flag value.
    ''' <summary>
    '''     Gets or sets whether the sheet tabs are shown.
    ''' </summary>
    Property ShowTabs() As Boolean

    ''' <summary>
    '''     An Indexer for setting or getting the visibility of table ranges
    ''' </summary>
    Default Property RangeIsVisible(ByVal range As String, ByVal type As ColumnsOrRows) As Boolean

    Property ProtectContents() As Boolean

    ''' <summary>
    ''' Determines wether the given name (string literal) is in the collection of range names.
    ''' </summary>
    ''' <param name="name">The name of the Range to be compared</param>
    ''' <param name="tableRangeNames">The collection of names to compare name with</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function ContainsNamedRange(ByVal name As String, ByVal tableRangeNames As Collection(Of String)) As Boolean

    ''' <summary>
    ''' Get/Set whether a table is a UserAdded table
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    ''' <remarks>
    ''' </remarks>
    Property IsUserAdded() As Boolean


#End Region

End Interface

Public Interface IPublishTable

    Function Create() As String
    Property TableFormat() As TableFormat
    Property IncludeFormatting() As Boolean
    ''' <summary>
    ''' Width is in points, 72 to the inch, so 144 means a table two inches wide.
    ''' </summary>
    Function GetTableWidthInPoints() As Double
End Interface

''' <summary>
''' Adds the spreadsheet model and publish view to the base publishing contract; a plain
''' IPublishTable reference does not expose them.
''' </summary>
Public Interface IPublishTableExtended
    Inherits IPublishTable

#Region " Properties "

    Property SpreadsheetModel() As ISpreadsheetModel
    Property TableView() As Renvetro.Data.Sections.PublishTableView

#End Region

End Interface
