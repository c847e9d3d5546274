' Implements a paste-special command on a workbook view. Enabled decides whether it may run, and
' Execute asks PasteSpecialDialog which part of the clipboard to paste, then pastes it into the
' selection while holding the view's lock. Whether locked cells block the command hangs on
' ProtectContents, which is true while the view's Tag is Nothing. The clipboard test is delegated
' to WorkbookViewCommand.AllowPasteClipboardContents.
Imports System.Windows.Forms
Imports SpreadsheetGear
Imports SpreadsheetGear.Windows.Forms
Imports Renvetro.Views
Imports Renvetro.Tables.Windows.Forms

Namespace Windows.Forms
   Public Class PasteSpecialCommand
      Implements ICommand

      Public Sub New(ByVal id As String, _
                     ByVal workbookview As SpreadsheetGear.Windows.Forms.WorkbookView)
         MyBase.New()
         _id = id
         ' The command id is copied here once; the ID setter changes only _id, so Enabled keeps
         ' switching on the id given at construction.
         _workbookViewCommandId = id
         _workbookView = workbookview
      End Sub

      Public Function Enabled() As Boolean Implements ICommand.Enabled
         ' Only the id pasteSpecial gets checks: it needs no locked cell in the selection, text on
         ' the clipboard and approval from AllowPasteClipboardContents; any other id is always
         ' enabled.
         Select Case _workbookViewCommandId
            Case "pasteSpecial"
               If LockedCellsInCurrentSelection() Then
                  Return False
               Else
                  Return Clipboard.ContainsText AndAlso WorkbookViewCommand.AllowPasteClipboardContents(ProtectContents, _workbookView)
               End If
            Case Else
               Return True
         End Select
      End Function

      Public Function Enabled(ByVal args As Object) As Boolean Implements ICommand.Enabled

      End Function

      Public Sub Execute() Implements ICommand.Execute
         If Enabled() Then
            Dim dialog As New PasteSpecialDialog
            If dialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
               Try
                  _workbookView.GetLock()
                  Select Case dialog.PasteSpecialType
                     Case PasteSpecialTypeEnum.All ' (Contents and Formats)
                        ' PasteOperation.None with both flags False pastes without arithmetic,
                        ' blank skipping or transposing.
                        _workbookView.PasteSpecial(PasteType.All, PasteOperation.None, False, False)
                        ' Pasting formats also brings over the source cells' Locked flag, so the
                        ' selection is unlocked again to stay editable under protection; Formulas
                        ' and Values leave Locked as it was.
                        _workbookView.RangeSelection.Locked = False
                     Case PasteSpecialTypeEnum.Formats
                        _workbookView.PasteSpecial(PasteType.Formats, PasteOperation.None, False, False)
                        _workbookView.RangeSelection.Locked = False
                     Case PasteSpecialTypeEnum.Formulas
                        _workbookView.PasteSpecial(PasteType.Formulas, PasteOperation.None, False, False)
                     Case PasteSpecialTypeEnum.Values
                        _workbookView.PasteSpecial(PasteType.Values, PasteOperation.None, False, False)
                  End Select
               Catch
               Finally
                  _workbookView.ReleaseLock()
               End Try
            End If
            ' The dialog is disposed whether the user chose OK or not.
            dialog.Dispose()
         End If
      End Sub

      Public Sub Execute(ByVal args As Object) Implements ICommand.Execute
         Execute()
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
         Return False
      End Function

      Public Function Value() As Object Implements ICommand.Value
         Return Nothing
      End Function

      Public Event AfterExecute As ICommand.AfterExecuteEventHandler Implements ICommand.AfterExecute
      Private _id As String
      Private _workbookViewCommandId As String
      Private _workbookView As WorkbookView

      Private Function LockedCellsInCurrentSelection() As Boolean
         Dim result As Boolean = False
         If ProtectContents() Then
            Try
               _workbookView.GetLock()
               For Each range As IRange In _workbookView.RangeSelection.Cells
                  If range.Locked Then
                     result = True
                     ' Leaving by Exit Try at the first locked cell still runs the Finally, so the
                     ' lock is released; for a selection of four cells with the second one locked,
                     ' only two cells are read.
                     Exit Try
                  End If
               Next
            Catch
            Finally
               _workbookView.ReleaseLock()
            End Try
         End If
         Return result
      End Function

      Public Property ProtectContents() As Boolean
         Get
            Return _workbookView.Tag Is Nothing
         End Get
         Set(ByVal value As Boolean)

         End Set
      End Property
End Class
End Namespace
