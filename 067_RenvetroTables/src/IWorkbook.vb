' Defines what a workbook must give the table code. That covers reading and writing RangeItem data
' by range key, narrowed if needed to a row, a cell, or chosen rows and columns, and turning keys
' into range references. It also covers inserting and removing rows, saving, and workbook-wide
' formatting and view settings. The find and replace members come in through IFind and IReplace.
' Several events are paired with an On... method, because only the implementing class can raise
' its own events, so other objects ask it to through that method.
Imports Renvetro.FindAndReplace
Imports System.ComponentModel
Imports Renvetro.Fact
Imports Renvetro.Data

<CLSCompliant(True)> _
Public Interface IWorkbook
Inherits IFind
Inherits IReplace

Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
Event ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
Sub OnProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)

ReadOnly Property Name() As String
ReadOnly Property FullName() As String

''' <summary>
''' this is key + Address of Row1
''' </summary>
Function GetRangeItem(ByVal key As String, Optional ByVal includeFormatting As Boolean = False) As RangeItem

''' <summary>
''' These overloads narrow the item to one row, or to one row and column, using 64-bit positions;
''' includeFormatting defaults to False in each one.
''' </summary>
Function GetRangeItem(ByVal key As String, ByVal row As Int64, Optional ByVal includeFormatting As Boolean = False) As RangeItem

Function GetRangeItem(ByVal key As String, ByVal row As Int64, ByVal column As Int64, Optional ByVal includeFormatting As Boolean = False) As RangeItem

''' <summary>
''' return a subset of a range item based on selected rows and/or columns.
''' </summary>
Function GetRangeItem(ByVal key As String, ByVal selectedRows As Collections.ObjectModel.Collection(Of Integer), ByVal selectedColumns As Collections.ObjectModel.Collection(Of Integer), Optional ByVal includeFormatting As Boolean = False) As RangeItem
Function GetRangeSummary(ByVal key As String) As RangeSummary

''' <summary>
''' Write counterparts of GetRangeItem; the second overload also passes the TableDefinition that
''' goes with the range.
''' </summary>
Sub SaveRangeItem(ByVal rangeItem As RangeItem)
Sub SaveRangeItem(ByVal rangeItem As RangeItem, ByVal tableDefinition As Definitions.TableDefinition)


Sub SaveRangeItem(ByVal rangeItem As RangeItem, ByVal row As Long)
Sub SaveRangeItem(ByVal rangeItem As RangeItem, ByVal row As Long, ByVal column As Long)

Function Evaluate(ByVal evaluateString As String) As Object

Function GetRangeReference(ByVal key As String) As String
''' <summary>
''' This overload takes four offsets, a row and a column for the first corner and a row and a column
''' for the second, next to the key.
''' </summary>
Function GetRangeReference(ByVal key As String, ByVal row1Offset As Integer, ByVal column1Offset As Integer, ByVal row2Offset As Integer, ByVal column2Offset As Integer) As String
Function GetWorksheetNameFromRangeReference(ByVal rangeReference As String) As String

''' <summary>
''' Rows can be addressed either by a reference string or by a RangeItem; an array overload of
''' RemoveRows is declared further down.
''' </summary>
Sub InsertRows(ByVal rangeReference As String, ByVal numberOfInsertRows As Integer)
Sub InsertRows(ByVal rangeItem As Tables.RangeItem, ByVal numberOfInsertRows As Integer)
Sub RemoveRows(ByVal rangeReference As String)
Sub RemoveRows(ByVal rangeItem As Tables.RangeItem, ByVal numberOfInsertRows As Integer)

Sub Save()
Sub SaveTo(ByVal fileName As String)

''' <summary>
''' Typed as Object, so callers must cast it to whatever object the implementation wraps.
''' </summary>
ReadOnly Property InternalImplementationObject() As Object

''' <summary>
''' e is passed ByRef, so an implementation may replace the event-args object that the caller sees
''' after the call.
''' </summary>
Sub NotifyUpdateDataItem(ByVal sender As Object, ByRef e As UpdateDataItemEventArgs)

Property BackgroundCalculation() As Boolean
''' <summary>
''' Browsable(False) keeps Worksheets out of property grids.
''' </summary>
<Browsable(False)> _
Property Worksheets() As IWorksheetCollection

Function ContainsNamedRange(ByVal name As String) As Boolean

Property ShowHeadings() As Boolean
Property ShowGridlines() As Boolean
Property UseFreezePanes() As Boolean

Sub ApplyCurrencyFormat(ByVal currencySymbol As String)
Sub ApplyDataEntryCellFormat(ByVal font As System.Drawing.Font, ByVal backColor As System.Drawing.Color, ByVal foreColor As System.Drawing.Color)
Sub ApplyFontName(ByVal fontName As String)

#Region " REDESIGNED FUNCTIONS "
Property CultureName() As String

Property CurrencySymbol() As String
Function GetCurrencySymbols() As Collections.ObjectModel.Collection(Of String)
''' <summary>
''' These take arrays, so several ranges, colors or sheets are handled in one call.
''' </summary>
Sub RemoveRows(ByVal rangeNames As String())
Sub ClearRanges(ByVal rangeNames As String())
Sub ClearBackgroundColors(ByVal colors As String())
Sub RemoveWorksheets(ByVal sheetNames As String())

#End Region

Property OverwriteLockedCells() As Boolean


Event GetTableDef(ByVal sender As Object, ByVal e As GetDefinitionEventArgs)
Event SaveTableItem(ByVal sender As Object, ByVal e As SaveTableItemEventArgs)
Event SaveAllTableData(ByVal sender As Object, ByVal e As SaveAllTableDataEventArgs)


' used only by the table definition dialog.
Function GetTableDefinition(ByVal rangeItemID As String) As Definitions.TableDefinition

Event SettingUpdate(ByVal sender As Object, ByVal e As FactChangedEventArgs)
Sub OnSettingUpdate(ByVal sender As Object, ByVal e As FactChangedEventArgs)
Sub ApplyHiddenRows(ByVal rangeItemID As String)

Function GetDBRangeItem(ByVal range As Object) As RangeItem

Event Update(ByVal sender As Object, ByVal e As NotifyObserverEventArgs)
Sub OnUpdate(ByVal sender As Object, ByVal e As NotifyObserverEventArgs)

Sub FormulaReset(ByVal rangeItem As RangeItem, ByVal rowOffset As Integer, ByVal columnOffset As Integer)
''' <summary>
''' Unlike the other events, this one passes the range ID as a plain string instead of an EventArgs
''' object.
''' </summary>
Event MakeDirty(ByVal sender As Object, ByVal rangeID As String)
End Interface
