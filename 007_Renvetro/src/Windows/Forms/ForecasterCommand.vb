' Command that opens a forecasting dialog on the active database range of a spreadsheet view.
' Enabled allows it only when the selection has no locked cells and the last table definition is a
' classic, non-Milestones one that is flagged PAVObject or has the ID Financials. Execute saves
' the view and adds twelve label columns after Column001, chosen by whether the table is Actual,
' 2ndYear or neither. For Actual tables it also seeds Column001 from the matching non-Actual
' range, then shows the dialog modally. The dialog part is compiled only when FORECASTER_CFX is
' defined.
Imports Renvetro
Imports Renvetro.Data
Imports Renvetro.Tables
Imports Renvetro.Fact
Imports Renvetro.Views
Imports Renvetro.Core.Editor

Namespace Windows.Forms

    Public Class ForecasterCommand
        Implements Views.ICommand

        Public Event AfterExecute As Views.ICommand.AfterExecuteEventHandler Implements Views.ICommand.AfterExecute

        Private _id As String
        Private _spreadsheetView As Tables.ISpreadsheetView

        Sub New(ByVal id As String, ByVal spreadsheetView As Tables.ISpreadsheetView)
            _id = id
            _spreadsheetView = spreadsheetView
        End Sub


        ''' <summary>
        ''' Returns False for locked cells or a Milestones table, True for PAVObject or Financials
        ''' tables, and False otherwise; with no classic table definition the final Return Nothing
        ''' also yields False for a Boolean.
        ''' </summary>
        Public Function Enabled() As Boolean Implements Views.ICommand.Enabled
            Dim lockedCells As Boolean = LockedCellsInCurrentSelection()
            If lockedCells = True Then
                Return False
            End If

            Dim tableDefinition As Renvetro.Tables.Definitions.ClassicTableDefinition = Nothing
            If _spreadsheetView.LastTableDefinition IsNot Nothing AndAlso TypeOf _spreadsheetView.LastTableDefinition Is Renvetro.Tables.Definitions.ClassicTableDefinition Then
                tableDefinition = _spreadsheetView.LastTableDefinition
            End If

            If tableDefinition IsNot Nothing Then
                If tableDefinition.ID.Contains("Milestones") Then
                    Return False
                End If
                If tableDefinition.PAVObject = True Or tableDefinition.ID = "Financials" Then
                    Return True
                Else
                    Return False
                End If
            End If
            Return Nothing
        End Function

        Public Function Enabled(ByVal args As Object) As Boolean Implements Views.ICommand.Enabled
        End Function

        Public Sub Execute() Implements Views.ICommand.Execute
            ' Enabled is checked again here, so calling Execute directly cannot bypass the
            ' locked-cell and table checks.
            If Not Me.Enabled Then Exit Sub

            Dim rangeItem As Tables.RangeItem = _spreadsheetView.GetActiveDBRangeItem

            'Get labels from db_generalassumptions if necessary
            Dim labels As Tables.IRow = Nothing
            ' For the db_generalassumptions2 range, labels come from the db_generalassumptions
            ' range; other ranges take labels from their own columns further down.
            If rangeItem IsNot Nothing AndAlso rangeItem.ID = "db_generalassumptions2" Then
                Dim rangeGA As Tables.RangeItem = _spreadsheetView.SpreadsheetModel.CurrentWorkbook.GetRangeItem("db_generalassumptions", False)
                labels = rangeGA.Columns.GetColumnLabels
            End If

            If rangeItem IsNot Nothing Then

                'Save everything
                Dim saveableView As Views.IEditableView = CType(_spreadsheetView, Views.IEditableView)
                ' The view is saved before the dialog opens; the CType fails if the view is not an
                ' IEditableView.
                saveableView.Save()

#If FORECASTER_CFX Then
                Dim form As New Forecaster.CFX.ForecasterForm
                ' The range is put into edit mode before the dialog's grid is bound to it.
                rangeItem.BeginEdit()
                With form.ForecasterControl
                    Dim paVcolumns As Boolean = False

                    'Fill columns if no labels have been found
                    If labels Is Nothing Then labels = rangeItem.Columns.GetColumnLabels

                    ' Column001 always comes first. Actual tables then use Column002 to Column013
                    ' and read the number format from cell 1. 2ndYear tables use Column017 to
                    ' Column028 with cell 16. All others use Column003 to Column014 with cell 2.
                    .Columns.Add("Column001", labels.Column001)

                    'ajuste para que el último valor que se inserte salga formateado 
                    Dim indice As Integer = 2

                    'Decide which row is used for fill every column in the grid
                    If _spreadsheetView.LastTableDefinition.ID.Contains("Actual") Then
                        paVcolumns = True
                        .Columns.Add("Column002", labels.Column002)
                        indice = 1
                        .Columns.Add("Column003", labels.Column003)
                        .Columns.Add("Column004", labels.Column004)
                        .Columns.Add("Column005", labels.Column005)
                        .Columns.Add("Column006", labels.Column006)
                        .Columns.Add("Column007", labels.Column007)
                        .Columns.Add("Column008", labels.Column008)
                        .Columns.Add("Column009", labels.Column009)
                        .Columns.Add("Column010", labels.Column010)
                        .Columns.Add("Column011", labels.Column011)
                        .Columns.Add("Column012", labels.Column012)
                        .Columns.Add("Column013", labels.Column013)
                    ElseIf _spreadsheetView.LastTableDefinition.ID.Contains("2ndYear") Then
                        .Columns.Add("Column017", labels.Column017)
                        indice = 16
                        .Columns.Add("Column018", labels.Column018)
                        .Columns.Add("Column019", labels.Column019)
                        .Columns.Add("Column020", labels.Column020)
                        .Columns.Add("Column021", labels.Column021)
                        .Columns.Add("Column022", labels.Column022)
                        .Columns.Add("Column023", labels.Column023)
                        .Columns.Add("Column024", labels.Column024)
                        .Columns.Add("Column025", labels.Column025)
                        .Columns.Add("Column026", labels.Column026)
                        .Columns.Add("Column027", labels.Column027)
                        .Columns.Add("Column028", labels.Column028)
                    Else
                        .Columns.Add("Column003", labels.Column003)
                        indice = 2
                        .Columns.Add("Column004", labels.Column004)
                        .Columns.Add("Column005", labels.Column005)
                        .Columns.Add("Column006", labels.Column006)
                        .Columns.Add("Column007", labels.Column007)
                        .Columns.Add("Column008", labels.Column008)
                        .Columns.Add("Column009", labels.Column009)
                        .Columns.Add("Column010", labels.Column010)
                        .Columns.Add("Column011", labels.Column011)
                        .Columns.Add("Column012", labels.Column012)
                        .Columns.Add("Column013", labels.Column013)
                        .Columns.Add("Column014", labels.Column014)


                    End If
                    .UseMultipleRows = False
                    ' Converts the view's absolute row to a row inside the range; for example,
                    ' view row 12 in a range starting at row 10 selects row 2.
                    .SelectedRow = _spreadsheetView.RowIndex - rangeItem.StartRow
                    .RangeItem = rangeItem

                    'Apply numberformat to first updated cell
                    Try
                        ' Takes the number format of cell indice in the selected row; an error or
                        ' an empty format leaves the control's format unchanged.
                        Dim numberformat As String = .RangeItem.Rows(.SelectedRow).Cells(indice).NumberFormat.Text
                        If Not String.IsNullOrEmpty(numberformat) Then .NumberFormat = numberformat
                    Catch
                    End Try
                    If paVcolumns Then
                        ' Strips every _Actual from the range ID, ignoring case, so X_Actual
                        ' becomes X. It then copies that range's Column001 values row by row into
                        ' the same row positions.
                        Dim rangeActual As Tables.RangeItem = _spreadsheetView.SpreadsheetModel.CurrentWorkbook.GetRangeItem(Replace(.RangeItem.ID, "_Actual", "", 1, -1, CompareMethod.Text), False)
                        If rangeActual IsNot Nothing Then
                            Dim i As Integer = 0
                            For Each row As Tables.Row In rangeActual.Rows
                                .RangeItem.Rows(i).Column001 = row.Column001
                                i += 1
                            Next
                        End If
                    End If
                End With
                ' Shown modally, so Execute returns only after the dialog closes.
                form.ShowDialog()
#End If
            End If
        End Sub

        Public Sub Execute(ByVal args As Object) Implements Views.ICommand.Execute
            ' The argument is ignored.
            Call Me.Execute()
        End Sub

        Property ID() As String Implements Views.ICommand.ID
            Get
                Return _id
            End Get
            Set(ByVal value As String)
                _id = value
            End Set
        End Property

        Function State() As Boolean Implements Views.ICommand.State
            ' Nothing converts to False for a Boolean.
            Return Nothing
        End Function

        Function Value() As Object Implements Views.ICommand.Value
            Return Nothing
        End Function

        ''' <summary>
        ''' Only a TableEditor view is inspected; for any other view the selection counts as
        ''' unlocked.
        ''' </summary>
        Private Function LockedCellsInCurrentSelection() As Boolean
            Dim lockedCells As Boolean = False

            If TypeOf _spreadsheetView Is Tables.SSGear.Windows.Forms.TableEditor Then
                Dim workbookView As SpreadsheetGear.Windows.Forms.WorkbookView = CType(_spreadsheetView, Tables.SSGear.Windows.Forms.TableEditor).WorkbookView

                Try
                    ' The workbook view lock is held while the cells are read and released in
                    ' Finally. The loop stops at the first locked cell, and an exception keeps
                    ' whatever was found before it.
                    workbookView.GetLock()

                    'In all cells of selected rangeItem:
                    For Each rangeCell As SpreadsheetGear.IRange In workbookView.RangeSelection.Cells
                        If rangeCell.Locked Then
                            lockedCells = True
                            Exit For
                        End If
                    Next
                Catch
                Finally
                    workbookView.ReleaseLock()
                End Try

            End If
            Return lockedCells

        End Function

    End Class


End Namespace
