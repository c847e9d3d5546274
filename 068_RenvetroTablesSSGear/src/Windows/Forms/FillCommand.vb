' Fills the current selection down or right by copying formulas from its first row or column into
' the rest of the selection. The id given to the constructor picks the fill direction. Execute
' first calls Enabled, which for a fill command refuses when LockedCellsInCurrentSelection finds a
' locked cell. It then holds the WorkbookView lock, clears the sheet's content protection for the
' copy, and restores the saved protection value and releases the lock in Finally. Enabled runs
' before Execute takes its own lock, so the lock taken during the locked-cell scan is not nested
' inside Execute's.
Imports System.Windows.Forms
Imports Renvetro.Views
Imports SpreadsheetGear
Imports SpreadsheetGear.Windows.Forms
Namespace Windows.Forms
Public Class FillCommand
    Implements ICommand

    Public Event AfterExecute As ICommand.AfterExecuteEventHandler Implements ICommand.AfterExecute


    Private _id As String

    Private _workbookView As SpreadsheetGear.Windows.Forms.WorkbookView
    ''' <summary>
    ''' Only "fillDown" and "fillRight" lead to a copy in Execute; any other id makes Execute lift
    ''' and restore protection without changing cells.
    ''' </summary>
    Private _workbookViewCommandId As String
    Public Sub New(ByVal id As String, ByVal workbookViewCommandId As String, ByVal workbookview As SpreadsheetGear.Windows.Forms.WorkbookView)
        _id = id
        _workbookViewCommandId = workbookViewCommandId
        _workbookView = workbookview
    End Sub
    Public Function Enabled() As Boolean Implements ICommand.Enabled

        ' For ids other than the two fill commands, the selection is not checked and the command
        ' is always enabled.
        Select Case _workbookViewCommandId
            Case "fillRight", "fillDown"
                If LockedCellsInCurrentSelection() Then
                    Return False
                Else
                    Return True
                End If
        End Select
        Return True

    End Function

    Public Function Enabled(ByVal args As Object) As Boolean Implements ICommand.Enabled

    End Function

    Public Sub Execute() Implements ICommand.Execute
        Dim bProtectContents As Boolean
        ' Set only after the original flag has been saved, so Finally never writes back a value
        ' that was not read first.
        Dim bProtectionLifted As Boolean = False
        Dim rngSelection As IRange


        If Not Enabled() Then
            MsgBox("There are locked cells in your current selection that prevents this table command from taking place.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Table command not allowed")
            Exit Sub
        End If

        Try


            Dim rngFillFrom As IRange
            Dim rngFillTo As IRange
            _workbookView.GetLock()

            bProtectContents = _workbookView.ActiveWorksheet.ProtectContents

            ' Protection is cleared so the copy can write into cells even while the sheet protects
            ' its contents.
            _workbookView.ActiveWorksheet.ProtectContents = False
            bProtectionLifted = True

            Select Case _workbookViewCommandId

                Case "fillDown"


                    rngSelection = _workbookView.RangeSelection
                    ' For a selection B2:D5 (4 rows, 3 columns), the source is row 0 (B2:D2) and
                    ' the target is rows 1 to 3 (B3:D5); a one-row selection changes nothing.
                    If rngSelection.RowCount > 1 Then
                        rngFillFrom = rngSelection.Cells(0, 0, 0, rngSelection.ColumnCount - 1)
                        rngFillTo = rngSelection.Cells(1, 0, rngSelection.RowCount - 1, rngSelection.ColumnCount - 1)
                        rngFillFrom.Copy(rngFillTo, PasteType.Formulas, PasteOperation.None, False, False)
                    End If
                Case "fillRight"
                    rngSelection = _workbookView.RangeSelection
                    If rngSelection.ColumnCount > 1 Then
                        ' For B2:D5, the source is column 0 (B2:B5) and the target is columns 1 to
                        ' 2 (C2:D5); a one-column selection changes nothing.
                        rngFillFrom = rngSelection.Cells(0, 0, rngSelection.RowCount - 1, 0)
                        rngFillTo = rngSelection.Cells(0, 1, rngSelection.RowCount - 1, rngSelection.ColumnCount - 1)
                        rngFillFrom.Copy(rngFillTo, PasteType.Formulas, PasteOperation.None, False, False)
                    End If

            End Select

        Catch
        Finally
            ' Runs whether or not the copy threw, so the sheet gets its saved protection back and
            ' the view lock is always released.
            If bProtectionLifted Then
                _workbookView.ActiveWorksheet.ProtectContents = bProtectContents
            End If
            _workbookView.ReleaseLock()
        End Try
    End Sub

    Public Sub Execute(ByVal args As Object) Implements ICommand.Execute
        Me.Execute()
    End Sub

    Public Property ID() As String Implements ICommand.ID

        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public Function State() As Boolean Implements ICommand.State

    End Function

    Public Function Value() As Object Implements ICommand.Value

    End Function

    ''' <summary>
    ''' Returns True at the first locked cell in the selection. The cells are scanned only when the
    ''' ProtectContents property is True, meaning the view has no Tag; otherwise it returns False
    ''' without scanning.
    ''' </summary>
    Private Function LockedCellsInCurrentSelection() As Boolean
        Dim ieCell As IRange
        Dim rngCheckLock As IRange
        Dim bLockedCells As Boolean = False
        If Me.ProtectContents Then
            Try

                _workbookView.GetLock()

                For Each ieCell In _workbookView.RangeSelection.Cells
                    rngCheckLock = ieCell
                    If rngCheckLock.Locked Then
                        bLockedCells = True
                        ' Leaving the Try block by GoTo still runs Finally, so the lock is
                        ' released on this early exit too.
                        GoTo exit_function
                    End If
                Next

            Catch
            Finally
                _workbookView.ReleaseLock()
            End Try
        End If
exit_function:
        Return bLockedCells

    End Function

    ''' <summary>
    ''' The value depends only on whether the view's Tag is set, and assigning to it has no effect.
    ''' </summary>
    Public Property ProtectContents() As Boolean
        Get
            'A "tag" property is used to indicate that the members of this group 
            'can act on protected worksheets (i.e., those that may not protect contents of protected worksheets)
            If _workbookView.Tag Is Nothing Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

End Class
End Namespace
