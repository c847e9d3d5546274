Option Explicit On 

Imports Renvetro.Data
Imports Renvetro.Fact

''' <summary>
''' A DocumentActionGroup that handles all the moving of Financials for the variety
''' of Context.  It defines actions like "Roll-Primary" which controls the Variance
''' values for all Tableblock tables that contain it, "Roll-Actual" which handles
''' tables marked Actual.  Special Logic within in each procedure handles special cases
''' within a particular Range.  The keyed Name of each Range must be in a set order.
''' </summary>
Public Class RollFinancials2
    Inherits List(Of RollFinancials2.iRollFinancialsAction)
    Implements IDocumentAction

    ''' <summary>
    ''' Primary Workbook to be processed.
    ''' </summary>
    Private Workbook As Renvetro.Tables.IWorkbook
    Private ContentModel As Renvetro.Data.ContentModel

    ''' <summary>
    ''' Controls Annual vs Monthly Detailed CostCenter Data.
    ''' </summary>
    Public AnnualDetail As ISimpleFact

    ''' <summary>
    ''' Used to validate that when a Document is Opened in NonHydrated mode,
    ''' only the Financials are "Rolled".  Once they are ed the NextYear CostCenter Detail is
    ''' built to their Version Document.  The Mode is then switched off so that when the document
    ''' is opened again the "Batch Utilities" are not run.
    ''' </summary>
    Public Startup As IValue

    ''' <summary>
    ''' Keeps track of the Plan Roles Last year.
    ''' </summary>
    Public StartingYear As IValue

    ''' <summary>
    ''' Whenever a Cell Value is set, the associated DataItem is saved automatically.
    ''' This allows us to save all the changes once at the end of the procedure
    ''' instead of every time.  It also ensures that each Range is only saved once.
    ''' </summary>
    Private RangesToSave As New List(Of Tables.RangeItem)

    ''' <summary>
    ''' A List of Resets that are to be done on DataItems after the Save has occured.
    ''' </summary>
    Private ResetCellList As New List(Of ResetCell)

    Public Sub Run(ByVal DocumentInfo As DocumentEventArgs) Implements IDocumentAction.Run
        Dim Action As iRollFinancialsAction
        Dim Range As Tables.RangeItem
        Dim Reset As ResetCell

        ' The document must implement IPlanDocument. Any other type fails this cast before
        ' Startup or StartingYear is touched.
        Workbook = CType(DocumentInfo.Document, IPlanDocument).SpreadsheetModel.CurrentWorkbook
        ContentModel = DocumentInfo.Document.ContentModel

        'Turn Off Hydration, so that the next "document open" skips over the
        'Annual Procedure.
        With Startup : .BeginEdit() : .Value = False : .EndEdit() : End With

        'Increment the Starting Year by one.
        With StartingYear : .BeginEdit() : .Value = (CInt(.Value) + 1) : .EndEdit() : End With

        ' Startup and StartingYear have already been changed and ended before any action runs,
        ' so they stay changed even if an action throws. Each Run adds one more to
        ' StartingYear. Actions run in list order and share RangesToSave and ResetCellList, so
        ' their order matters.
        RangesToSave.Clear()
        ResetCellList.Clear()
        For Each Action In Me
            Action.Run(Me)
        Next

        'Save All Ranges.
        For Each Range In RangesToSave
            ' Values written through the RangeItem overloads of ShiftCells and CopyCellValue
            ' are not saved by those helpers. They are saved here, after all actions have run.
            Range.Save()
        Next

        'Reset Formulas.
        For Each Reset In ResetCellList
            ' Formula resets are applied only after every queued range is saved, and in the
            ' order they were queued. A cell queued twice is reset twice.
            Workbook.FormulaReset(Reset.RangeItem, Reset.rowOffset, Reset.columnOffset)
        Next

    End Sub

    ''' <summary>
    ''' Handles "Rolling" the Primary Year columns across the given Workbook.
    ''' NOTE:  This function is customized for a particular workbook as some bloated
    ''' requirement grows unwiedely as do coincidental workflows across the various
    ''' workbooks.
    ''' </summary>
    Private Sub RollPrimary(ByVal Year1MonthlyIndex As Integer, ByVal Year2MonthlyIndex As Integer, _
                           ByVal Year2EntryIndex As Integer, ByVal Year5EntryIndex As Integer, _
                           ByVal Year1Index As Integer, _
                           ByVal Actual_Year1MonthlyIndex As Integer, ByVal Actual_Year2MonthlyIndex As Integer, _
                           ByVal Actual_Year2EntryIndex As Integer, ByVal Actual_Year5EntryIndex As Integer, _
                           ByVal Actual_Year1Index As Integer)

        Dim TableDataItem As Renvetro.Data.Fenbetix.TableItem
        Dim RangeItem As Tables.RangeItem
        Dim Offset As Integer
        Dim RowIndex As Integer
        Dim ColIndex As Integer

        For Each TableDataItem In ContentModel.Data.DataGroups("Tables")

            ' A range qualifies only when its first row has exactly Year5EntryIndex + 1 or
            ' Actual_Year5EntryIndex + 1 cells. Empty ranges and other widths are left alone
            ' and are not queued for saving.
            For Each RangeItem In TableDataItem.Tableblocks

                'Verify that the Row contains the required number of cells.
                If RangeItem.Rows.Count > 0 AndAlso _
                   (RangeItem.Rows(0).Cells.Count = (Year5EntryIndex + 1) Or _
                    RangeItem.Rows(0).Cells.Count = (Actual_Year5EntryIndex + 1)) Then

                    'Indicates the number of Recent Actuals and is used to offset Year2EntryIndex.
                    Offset = 0

                    'Includes the Column 0, Year1 Actual.
                    If RangeItem.Rows(0).Cells.Count = (Actual_Year5EntryIndex + 1) Then
                        ' A row of Actual width shifts every Year2 position one column left.
                        ' For example, with Year5EntryIndex 30 and Actual_Year5EntryIndex 29,
                        ' a 31-cell row keeps Offset 0 and a 30-cell row takes -1, so
                        ' Year2EntryIndex 20 becomes 19. When both widths are equal, the range
                        ' always takes -1.
                        Offset = -1
                    End If

                    'Shift all cells to the left 1.
                    ShiftCells(RangeItem, Year2EntryIndex + Offset, True)

                    ' AnnualDetail.Value must hold a Boolean. DirectCast throws if it holds
                    ' any other type, such as the string "True".
                    If DirectCast(AnnualDetail.Value, Boolean) Then
                        For RowIndex = 0 To RangeItem.Rows.Count - 1
                            For ColIndex = 0 To 11
                                ' Twelve monthly columns are copied from the Year2 block into
                                ' the Year1 block. With Year1MonthlyIndex 1, Year2MonthlyIndex
                                ' 13 and Offset 0, columns 13 to 24 are copied into columns 1
                                ' to 12. The Year2 cells are then queued for a formula reset.
                                CopyCellValue(RangeItem, RowIndex, Year1MonthlyIndex + Offset + ColIndex, RangeItem, RowIndex, Year2MonthlyIndex + Offset + ColIndex)
                                ResetCellList.Add(New ResetCell(RangeItem, RowIndex, Year2MonthlyIndex + Offset + ColIndex))
                            Next
                        Next
                    End If

                    'Note that this range needs to be saved.
                    RangesToSave.Add(RangeItem)

                End If

            Next

        Next

    End Sub

    ''' <summary>
    ''' Local Function to handle the Shift of a single Cell Formula.
    ''' </summary>
    ''' <param name="RangeItemID">Name of DataItem to modify.</param>
    ''' <param name="StartCol">The Column Index to start at.</param>
    ''' <remarks>This function was required as a ShiftRightAction cannot be
    ''' run directly from the Workbook.</remarks>
    Private Sub ShiftCells(ByVal RangeItemID As String, ByVal StartCol As Integer, Optional ByVal DefaultLast As Boolean = True)
        ' The by-name overloads look the range up and save it immediately. This differs from
        ' the RangeItem overloads, whose saves are left to Run.
        Dim RangeItem As Renvetro.Tables.RangeItem = Workbook.GetRangeItem(RangeItemID, False)
        ShiftCells(RangeItem, StartCol, DefaultLast)
        RangeItem.Save()
    End Sub

    Private Sub ShiftCells(ByVal RangeItem As Renvetro.Tables.RangeItem, ByVal start As Integer, Optional ByVal DefaultLast As Boolean = True)
        'Local Function to handle the Shift of a single Cell Formula.
        Dim RowIndex As Integer
        Dim i As Integer
        Dim Row As Tables.Row

        For RowIndex = 0 To RangeItem.Rows.Count - 1
            Row = RangeItem.Rows(RowIndex)

            'Shift Values left 1.
            For i = start To Row.Cells.Count - 2
                ' Cells holding a formula are skipped, so only plain value cells take their
                ' right neighbour's value. For a 6-cell row with start 2, i runs from 2 to 4
                ' and cell 5 keeps its value. With DefaultLast, cell 5 is also queued for a
                ' reset.
                If String.IsNullOrEmpty(Row.Cells(i).Formula) Then
                    Row.Cells(i).Value = Row.Cells(i + 1).Value
                End If
            Next

            'Reset the last cell to it's default.
            If DefaultLast Then ResetCellList.Add(New ResetCell(RangeItem, RowIndex, RangeItem.Rows(0).Cells.Count - 1))

        Next

    End Sub

    ''' <summary>
    ''' Helper function to copies a cell value from one cell to another.
    ''' </summary>
    ''' <param name="TargetID">Name of DataItem to modify.</param>
    ''' <param name="TargetRowIndex">Target Row Index.</param>
    ''' <param name="TargetCellIndex">Target Column Index.</param>
    ''' <param name="SourceID">Name of DataItem to Read from.</param>
    ''' <param name="SourceRowIndex">Source Row Index.</param>
    ''' <param name="SourceCellIndex">Source Column Index.</param>
    Private Sub CopyCellValue(ByVal TargetID As String, ByVal TargetRowIndex As Integer, ByVal TargetCellIndex As Integer, _
                            ByVal SourceID As String, ByVal SourceRowIndex As Integer, ByVal SourceCellIndex As Integer)

        Dim TargetRange As Renvetro.Tables.RangeItem = Workbook.GetRangeItem(TargetID, False)
        CopyCellValue(TargetRange, TargetRowIndex, TargetCellIndex, Workbook.GetRangeItem(SourceID, False), SourceRowIndex, SourceCellIndex)
        TargetRange.Save()

    End Sub

    Private Sub CopyCellValue(ByVal TargetRange As Tables.RangeItem, ByVal TargetRowIndex As Integer, ByVal TargetCellIndex As Integer, _
                            ByVal SourceRange As Tables.RangeItem, ByVal SourceRowIndex As Integer, ByVal SourceCellIndex As Integer)

        ' Only Value is assigned, and nothing is saved here. Both indexes must exist in their
        ' ranges.
        TargetRange.Rows(TargetRowIndex).Cells(TargetCellIndex).Value = SourceRange.Rows(SourceRowIndex).Cells(SourceCellIndex).Value

    End Sub

    ''' <summary>
    ''' Handles populating the array with the correct cell for each row.
    ''' </summary>
    ''' <param name="TargetColumnIndex">First of the twelve target month columns.</param>
    ''' <param name="SourceColumnIndex">First of the twelve source month columns.</param>
    Private Sub CopyCellValueForEachRow(ByVal RangeItemID As String, ByVal TargetColumnIndex As Integer, _
                                        ByVal SourceColumnIndex As Integer)
        Dim RangeItem As Renvetro.Tables.RangeItem = Workbook.GetRangeItem(RangeItemID, False)
        CopyCellValueForEachRow(RangeItem, TargetColumnIndex, SourceColumnIndex)
        RangeItem.Save()

    End Sub

    Private Sub CopyCellValueForEachRow(ByVal RangeItem As Renvetro.Tables.RangeItem, ByVal TargetColumnIndex As Integer, _
                                        ByVal SourceColumnIndex As Integer)

        Dim RowIndex As Integer
        Dim MonthIndex As Integer

        For RowIndex = 0 To RangeItem.Rows.Count - 1
            For MonthIndex = 0 To 11
                CopyCellValue(RangeItem, RowIndex, TargetColumnIndex + MonthIndex, _
                                 RangeItem, RowIndex, SourceColumnIndex + MonthIndex)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Simple Class to Persist Shift Information.
    ''' </summary>
    Public Class ShiftCellsAction
        Implements iRollFinancialsAction

        Public RangeItemID As String
        Public StartCol As Integer
        Public DefaultLast As Boolean = True

        ''' <summary>
        ''' A nested class may call the Private members of its containing class. This is how
        ''' these actions reach the helpers, Workbook and ResetCellList.
        ''' </summary>
        Public Sub Run(ByVal Parent As RollFinancials2) Implements iRollFinancialsAction.Run
            Parent.ShiftCells(RangeItemID, StartCol, DefaultLast)
        End Sub

    End Class


    Public Class CopyCellValueAction
        Implements iRollFinancialsAction

        Public TargetID As String
        Public TargetRowIndex As Integer
        Public TargetCellIndex As Integer
        Public SourceID As String
        Public SourceRowIndex As Integer
        Public SourceCellIndex As Integer

        Public Sub Run(ByVal Parent As RollFinancials2) Implements iRollFinancialsAction.Run
            Parent.CopyCellValue(TargetID, TargetRowIndex, TargetCellIndex, SourceID, SourceRowIndex, SourceCellIndex)
        End Sub

    End Class

    Public Class CopyCellValueForEachRowAction
        Implements iRollFinancialsAction

        Public RangeItemID As String
        Public TargetColumnIndex As Integer
        Public SourceColumnIndex As Integer

        Public Sub Run(ByVal Parent As RollFinancials2) Implements iRollFinancialsAction.Run
            Parent.CopyCellValueForEachRow(RangeItemID, TargetColumnIndex, SourceColumnIndex)
        End Sub

    End Class


    Public Class ResetColumnsAction
        Implements iRollFinancialsAction

        Public RangeItemID As String
        Public StartCol As Integer
        Public EndCol As Integer = -1

        Public Sub Run(ByVal Parent As RollFinancials2) Implements iRollFinancialsAction.Run

            ' This action only queues resets. The formulas change later in Run, after the
            ' ranges are saved.
            Dim RangeItem As Renvetro.Tables.RangeItem = Parent.Workbook.GetRangeItem(RangeItemID, False)
            Dim RowIndex As Integer
            Dim i As Integer

            For RowIndex = 0 To RangeItem.Rows.Count - 1
                ' EndCol defaults to -1, and Math.Max turns any EndCol below StartCol into
                ' StartCol alone. With StartCol 4 and EndCol -1, only column 4 is reset. With
                ' StartCol 4 and EndCol 6, columns 4, 5 and 6 are reset.
                For i = StartCol To Math.Max(StartCol, EndCol)
                    Parent.ResetCellList.Add(New ResetCell(RangeItem, RowIndex, i))
                Next
            Next

        End Sub

    End Class


    Public Class RollPrimaryAction
        Implements iRollFinancialsAction

        Public Year1MonthlyIndex As Integer
        Public Year2MonthlyIndex As Integer
        Public Year2EntryIndex As Integer
        Public Year5EntryIndex As Integer
        Public Year1Index As Integer

        Public Actual_Year1MonthlyIndex As Integer
        Public Actual_Year2MonthlyIndex As Integer
        Public Actual_Year2EntryIndex As Integer
        Public Actual_Year5EntryIndex As Integer
        Public Actual_Year1Index As Integer

        Public Sub Run(ByVal Parent As RollFinancials2) Implements iRollFinancialsAction.Run
            Parent.RollPrimary(Year1MonthlyIndex, Year2MonthlyIndex, Year2EntryIndex, Year5EntryIndex, Year1Index, _
                               Actual_Year1MonthlyIndex, Actual_Year2MonthlyIndex, Actual_Year2EntryIndex, Actual_Year5EntryIndex, Actual_Year1Index)
        End Sub

    End Class

    ''' <summary>
    ''' Class that handles a reset of the formula to it's default.
    ''' </summary>
    Private Class ResetCell
        Public RangeItem As Renvetro.Tables.RangeItem
        ''' <summary>
        ''' These are a row index and a column index into RangeItem.Rows, as queued by
        ''' ShiftCells, RollPrimary and ResetColumnsAction.
        ''' </summary>
        Public rowOffset As Integer
        Public columnOffset As Integer

        Public Sub New(ByVal _RangeItem As Renvetro.Tables.RangeItem, ByVal _rowOffset As Integer, ByVal _columnOffset As Integer)
            RangeItem = _RangeItem
            rowOffset = _rowOffset
            columnOffset = _columnOffset
        End Sub

    End Class

    ''' <summary>
    ''' Interface for all possible Cell Functions that make up a workflow.
    ''' </summary>
    Public Interface iRollFinancialsAction
        ''' <summary>
        ''' Run receives the owning RollFinancials2, so every action shares its workbook, save
        ''' list and reset list.
        ''' </summary>
        Sub Run(ByVal Parent As RollFinancials2)
    End Interface

End Class
