' Wraps a SpreadsheetGear WorkbookView in two ICommand classes, each keyed by a string id that
' picks the action to run. WorkbookViewCommand runs most of its actions through the view's
' ActiveCommandManager, so they can be undone. Its Enabled check gates Execute: undo and redo
' availability, locked cells in the selection, and whether the clipboard block would reach locked
' cells. These checks apply only while the view's Tag is Nothing. WorkbookViewCommand2 hides or
' unhides rows and columns and autofits columns. It turns off the sheet's protection for that step
' and then puts the saved setting back. Both classes do their work between GetLock and ReleaseLock
' on the view.
Imports SpreadsheetGear
Imports SpreadsheetGear.Windows.Forms
Imports Renvetro.Views

Namespace Windows.Forms
	''' <summary>
	''' Encapsulates properties using the specified command manager to 
	''' interact with the spreadsheet.
	''' </summary>
	Public Class WorkbookViewCommand
		Implements ICommand

		Public Event AfterExecute As ICommand.AfterExecuteEventHandler _
		Implements ICommand.AfterExecute

		''' <summary>
		''' id is the value reported through ID, while workbookViewCommandId is the key that
		''' Enabled, Execute and CreateSpreadsheetGearCommand switch on.
		''' </summary>
		Public Sub New(ByVal id As String, ByVal workbookViewCommandId As String, _
		ByVal workbookview As WorkbookView)
			_id = id
			_workbookViewCommandId = workbookViewCommandId
			_workbookView = workbookview
		End Sub

		''' <summary>
		''' Any id without a case here, such as "copy" or "insertRows", is enabled. Paste also needs
		''' text on the clipboard and a block that lands on no locked cell.
		''' </summary>
		Public Overloads Function Enabled() As Boolean Implements ICommand.Enabled
			Dim returnVal As Boolean = True
			Select Case _workbookViewCommandId
				Case "undo"
					returnVal = _workbookView.ActiveCommandManager.CanUndo
				Case "redo"
					returnVal = _workbookView.ActiveCommandManager.CanRedo
				Case "paste"
					If LockedCellsInCurrentSelection() Then
						Return False
					End If
					Return Clipboard.ContainsText AndAlso AllowPasteClipboardContents(ProtectContents, _workbookView)
				Case "cut", "delete"
					If LockedCellsInCurrentSelection() Then
						Return False
					End If
					Return True
			End Select
			Return returnVal
		End Function

		''' <summary>
		''' Does nothing when Enabled is False. Enabled runs before the lock is taken here, so its
		''' own checks take and release the lock separately.
		''' </summary>
		Public Sub Execute() _
 Implements ICommand.Execute
			If Enabled() Then
				Try
					_workbookView.GetLock()
					Dim deleteActionCommand As Command
					Dim deleteContentsCommand As Command
					Dim genericCommand As Command
					Select Case _workbookViewCommandId
						Case "undo"
							_workbookView.ActiveCommandManager.Undo()
						Case "redo"
							_workbookView.ActiveCommandManager.Redo()
						Case "deleteColumns", "deleteRows", "delete"
							deleteActionCommand = CreateSpreadsheetGearCommand()
							If deleteActionCommand IsNot Nothing Then
								_workbookView.ActiveCommandManager.Execute(deleteActionCommand)
							End If
						Case "displayFormulaMessageBox"
							DisplayFormulaMessageBox()
						Case "cut"
							' The copy must come before the clear, so the clipboard gets the
							' values that are about to be removed. A failed copy is swallowed, and
							' the clear still runs.
							Try
								_workbookView.GetLock()
								_workbookView.Copy()
							Catch
							Finally
								_workbookView.ReleaseLock()
							End Try
							deleteContentsCommand = CreateSpreadsheetGearCommand()
							If deleteContentsCommand IsNot Nothing Then
								_workbookView.ActiveCommandManager.Execute(deleteContentsCommand)
							End If
						Case Else
							' Copy, paste, insert, currency and percent all reach this branch. An
							' id with no case in CreateSpreadsheetGearCommand yields Nothing, so
							' no command runs.
							genericCommand = CreateSpreadsheetGearCommand()
							If genericCommand IsNot Nothing Then
								_workbookView.ActiveCommandManager.Execute(genericCommand)
							End If
							If _workbookViewCommandId = "paste" Then
								' Under protection, the whole selection is unlocked after a paste,
								' so the cells just pasted into stay editable.
								UnLockCellsInCurrentSelection()
							End If
					End Select
				Catch ex As Exception
					' The error is rethrown unchanged, and Finally still releases the view lock.
					Throw
				Finally
					_workbookView.ReleaseLock()
				End Try
			End If
		End Sub

		Private Sub DisplayFormulaMessageBox()
			Dim cell As IRange
			cell = _workbookView.RangeSelection
			If cell IsNot Nothing Then
				' Only the top-left cell of the selection is shown. Joining it to "" turns a
				' Nothing formula into an empty string before MsgBox.
				Dim formula As String = "" & cell.Cells(0, 0).Formula
				MsgBox(formula, , "Spreadsheet Formula Details")
			End If
		End Sub

		Public Sub Execute(ByVal args As Object) _
		Implements ICommand.Execute
			' The argument is ignored, and the call goes through the same Enabled gate.
			Execute()
		End Sub

		Public Property ID() As String _
		Implements ICommand.ID
			Get
				Return _id
			End Get
			Set(ByVal value As String)
				_id = value
			End Set
		End Property

		Public Function State() As Boolean _
		Implements ICommand.State
			Return False
		End Function

		Public Function Value() As Object _
 Implements ICommand.Value
			Return _value
		End Function

		''' <summary>
		''' Builds the SpreadsheetGear command for the current selection. It returns Nothing for an
		''' unlisted id or when creation throws. Row and column commands widen the selection to
		''' whole rows or columns first.
		''' </summary>
		Private Function CreateSpreadsheetGearCommand() As SpreadsheetGear.Windows.Forms.Command
			Dim spreadsheetGearCommand As Command = Nothing
			Try
				Select Case _workbookViewCommandId
					Case "cut"
						spreadsheetGearCommand = _workbookView.ActiveCommandManager.CreateCommandClearContents(_workbookView.RangeSelection)
					Case "copy"
						spreadsheetGearCommand = _workbookView.ActiveCommandManager.CreateCommandCopy(_workbookView.RangeSelection)
					Case "paste"
						spreadsheetGearCommand = _workbookView.ActiveCommandManager.CreateCommandPaste(_workbookView.RangeSelection)
					Case "deleteColumns"
						spreadsheetGearCommand = _workbookView.ActiveCommandManager.CreateCommandDelete(_workbookView.RangeSelection.EntireColumn, DeleteShiftDirection.Left)
					Case "deleteRows"
						spreadsheetGearCommand = _workbookView.ActiveCommandManager.CreateCommandDelete(_workbookView.RangeSelection.EntireRow, DeleteShiftDirection.Up)
					Case "insertColumns"
						spreadsheetGearCommand = _workbookView.ActiveCommandManager.CreateCommandInsert(_workbookView.RangeSelection.EntireColumn, InsertShiftDirection.Right)
					Case "insertRows"
						spreadsheetGearCommand = _workbookView.ActiveCommandManager.CreateCommandInsert(_workbookView.RangeSelection.EntireRow, InsertShiftDirection.Down)
					Case "currency"
						' Uses Excel-style sections for positive and negative numbers, so 1234
						' shows as $1,234 with space for a closing parenthesis, and -1234 shows as
						' ($1,234).
						spreadsheetGearCommand = New NumberFormatCommand("$#,##0_);($#,##0)", _workbookView.RangeSelection)
					Case "percent"
						' 0.25 shows as 25%.
						spreadsheetGearCommand = New NumberFormatCommand("0%", _workbookView.RangeSelection)
					Case "delete"
						spreadsheetGearCommand = _workbookView.ActiveCommandManager.CreateCommandClearContents(_workbookView.RangeSelection)
				End Select
			Catch
			End Try
			Return spreadsheetGearCommand
		End Function

		Public Overloads Function Enabled(ByVal args As Object) As Boolean _
		Implements Renvetro.Views.ICommand.Enabled
		End Function

		''' <summary>
		''' Under protection, returns True at the first locked cell found in the selection. An error
		''' while scanning leaves the result False.
		''' </summary>
		Private Function LockedCellsInCurrentSelection() As Boolean
			Dim lockedCells As Boolean = False
			If ProtectContents Then
				Try
					_workbookView.GetLock()
					For Each cell As IRange In _workbookView.RangeSelection.Cells
						If cell.Locked Then
							lockedCells = True
							Exit For
						End If
					Next
				Catch
				Finally
					_workbookView.ReleaseLock()
				End Try
			End If
			Return lockedCells
		End Function

		''' <summary>
		''' Only a clipboard block larger than the selection in either direction is checked here.
		''' The selection itself is covered by LockedCellsInCurrentSelection. Any error leaves the
		''' result True.
		''' </summary>
		Public Shared Function AllowPasteClipboardContents(ByVal protectCOntents As Boolean, ByVal workbookView As WorkbookView) As Boolean
			Dim canPasteClipboardContents As Boolean = True
			If protectCOntents Then
				Try
					workbookView.GetLock()
					Dim clipBoardRowCount As Integer
					Dim clipBoardColCount As Integer
					' Rows are counted by splitting on carriage returns, and columns by splitting
					' the first row on tabs. For example, "a<Tab>b<CR><LF>c<Tab>d" gives 2 rows
					' and 2 columns; a line end after the last row, as a copied range has, starts none.
					clipBoardRowCount = Clipboard.GetText().TrimEnd(ControlChars.Cr, ControlChars.Lf).Split(ControlChars.Cr).Length
					If clipBoardRowCount < 1 Then
						clipBoardRowCount = 1
					End If

					' Only the first line is used; LF does not matter, because the split on CR
					' ends that line first.
					clipBoardColCount = Clipboard.GetText().Split(ControlChars.Cr)(0).Split(ControlChars.Tab).Length

					If clipBoardColCount < 1 Then
						clipBoardColCount = 1
					End If
					If clipBoardRowCount > workbookView.RangeSelection.RowCount Or clipBoardColCount > workbookView.RangeSelection.ColumnCount Then
						' The block is anchored at the selection's top-left cell. For example, if
						' B2 is selected and the clipboard holds 2 rows of 3 columns, cells B2:D3
						' are scanned.
						Dim renagePotentialPaste As IRange = workbookView.RangeSelection(0, 0, clipBoardRowCount - 1, clipBoardColCount - 1)
						For Each cell As IRange In renagePotentialPaste.Cells
							If cell.Locked Then
								canPasteClipboardContents = False
								Exit For
							End If
						Next
					End If
				Catch
				Finally
					workbookView.ReleaseLock()
				End Try
			End If
			AllowPasteClipboardContents = canPasteClipboardContents
		End Function

		''' <summary>
		''' The result stays False on every path. Callers use it only for its side effect.
		''' </summary>
		Private Function UnLockCellsInCurrentSelection() As Boolean
			UnLockCellsInCurrentSelection = False
			If ProtectContents Then
				Try
					_workbookView.GetLock()
					_workbookView.RangeSelection.Cells.Locked = False
				Catch
				Finally
					_workbookView.ReleaseLock()
				End Try
			End If
		End Function

		Dim _id As String

		''' <summary>
		''' The key that picks the action, matched exactly and case-sensitively against the Select
		''' Case strings.
		''' </summary>
		Dim _workbookViewCommandId As String
		Dim _workbookView As WorkbookView
		Dim _showUI As Boolean = False
		Dim _value As Object

		''' <summary>
		''' Derived from the view's Tag alone: the locked-cell rules apply when Tag is Nothing, and
		''' any other Tag turns them off.
		''' </summary>
		Public Property ProtectContents() As Boolean
			Get
				Return (_workbookView.Tag Is Nothing)
			End Get
			Set(ByVal value As Boolean)

			End Set
		End Property
	End Class

	''' <summary>
	''' Encapsulates command to allow hiding and unhiding of rows and columns.
	''' </summary>
	Public Class WorkbookViewCommand2
		Implements ICommand

		Public Event AfterExecute As ICommand.AfterExecuteEventHandler _
		Implements ICommand.AfterExecute

#Region " constructors "
		''' <summary>
		''' Same arguments as WorkbookViewCommand: id for ID, and a key such as "rowHide" or
		''' "columnAutoFit" for Execute.
		''' </summary>
		Public Sub New(ByVal id As String, ByVal workbookViewCommandId As String, _
		ByVal workbookview As WorkbookView)
			_id = id
			_workbookViewCommandId = workbookViewCommandId
			_workbookView = workbookview
		End Sub
#End Region

#Region " enabled related overloaded methods "
		Public Overloads Function Enabled() As Boolean Implements ICommand.Enabled
			' No lock checks are needed, because Execute lifts sheet protection while it runs.
			Return True
		End Function

		Public Overloads Function Enabled(ByVal args As Object) As Boolean _
		Implements Renvetro.Views.ICommand.Enabled
		End Function
#End Region

		Public Sub Execute() _
		Implements ICommand.Execute
			Try
				Dim activeWorksheetProtectContents As Boolean
				_workbookView.GetLock()
				' The current protection setting is saved so that it can be put back after the
				' change.
				activeWorksheetProtectContents = _workbookView.ActiveWorksheet.ProtectContents()
				_workbookView.ActiveWorksheet.ProtectContents = False
					' An unlisted id changes nothing, but protection is still turned off and then
					' restored.
					Select Case _workbookViewCommandId
						Case "rowHide"
							_workbookView.RangeSelection.EntireRow.Hidden = True
						Case "rowUnhide"
							_workbookView.RangeSelection.EntireRow.Hidden = False
						Case "columnHide"
							_workbookView.RangeSelection.EntireColumn.Hidden = True
						Case "columnUnhide"
							_workbookView.RangeSelection.EntireColumn.Hidden = False
						Case "columnAutoFit"
							_workbookView.RangeSelection.EntireColumn.AutoFit()
					End Select
				' Restores the saved setting, so a protected sheet is protected again after the
				' hide, unhide or autofit.
				_workbookView.ActiveWorksheet.ProtectContents = activeWorksheetProtectContents
			Catch
			Finally
				_workbookView.ReleaseLock()
			End Try
		End Sub

		Public Sub Execute(ByVal args As Object) _
		Implements ICommand.Execute
			Execute()
		End Sub

		Public Property ID() As String _
		Implements ICommand.ID
			Get
				Return _id
			End Get
			Set(ByVal value As String)
				_id = value
			End Set
		End Property

		Public Function State() As Boolean _
		Implements ICommand.State
			Return False
		End Function

		Public Function Value() As Object _
		Implements ICommand.Value
			' This command carries no value.
			Return Nothing
		End Function

		Dim _id As String

		Dim _workbookView As WorkbookView
		Dim _workbookViewCommandId As String

	End Class

End Namespace
