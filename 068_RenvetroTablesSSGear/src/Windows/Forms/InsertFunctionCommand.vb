' Offers an insert-function command on a workbook view. When enabled, it shows
' InsertFunctionDialog with the base command's function names, clears the top-left cell of the
' selection and types an equals sign plus the chosen name as keystrokes. Enabled depends on
' LockedCellsInCurrentSelection, which checks for locked cells only while ProtectContents holds,
' that is while the view's Tag is Nothing. Each access to the workbook is bracketed by GetLock and
' ReleaseLock.
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports SpreadsheetGear
Imports SpreadsheetGear.Windows.Forms

Namespace Windows.Forms
   Public Class InsertFunctionCommand
      Inherits Renvetro.Tables.Windows.Forms.InsertFunctionCommand
      Public Sub New(ByVal id As String, _
                              ByVal workbookview As SpreadsheetGear.Windows.Forms.WorkbookView)
         MyBase.New()
         _id = id
         _workbookView = workbookview
      End Sub

      Public Overrides Function Enabled() As Boolean
         Return Not LockedCellsInCurrentSelection()
      End Function

      Public Overrides Function Enabled(ByVal args As Object) As Boolean

      End Function

      Public Overrides Sub Execute()
         If Enabled() Then
            Using insertFunctionDialog As New InsertFunctionDialog
               insertFunctionDialog.FunctionNames = FunctionNames
               If insertFunctionDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                  Dim functionName As String
                  Try
                     _workbookView.GetLock()
                     ' Only cell (0, 0) of the selection is cleared, so for a selection B2:D4 just
                     ' B2 is emptied.
                     Dim range As IRange = _workbookView.RangeSelection.Cells(0, 0)
                     range.ClearContents()
                  Catch
                  Finally
                     _workbookView.ReleaseLock()
                  End Try
                  functionName = insertFunctionDialog.FunctionName
                  If functionName IsNot Nothing Then
                     ' SendKeys types into whichever control has focus, so picking SUM sends the
                     ' keystrokes =SUM rather than writing a value into the range.
                     SendKeys.Send("=" & insertFunctionDialog.FunctionName)
                  End If
               End If
            End Using
         End If
      End Sub

      Public Overrides Sub Execute(ByVal args As Object)
         Execute()
      End Sub

      Public Overrides Property ID() As String
         Get
            Return _id
         End Get
         Set(ByVal value As String)
            _id = value
         End Set
      End Property

      Public Overrides Function State() As Boolean
         Return False
      End Function

      Public Overrides Function Value() As Object
         Return Nothing
      End Function
      Private _id As String
      Private _workbookView As WorkbookView
      Private Function LockedCellsInCurrentSelection() As Boolean
         Dim result As Boolean = False
         If ProtectContents() Then
            Try
               _workbookView.GetLock()
               For Each range As IRange In _workbookView.RangeSelection.Cells
                  If range.Locked Then
                     result = True
                     ' Exit Try stops at the first locked cell and still runs the Finally, so the
                     ' lock is released on this early exit too.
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
