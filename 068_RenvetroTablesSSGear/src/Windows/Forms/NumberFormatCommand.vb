' Wraps a number-format change to one range as an undoable SpreadsheetGear command bound to that
' range's workbook.
Imports SpreadsheetGear.Windows.Forms
Imports SpreadsheetGear
Imports System.Windows.Forms

Namespace Windows.Forms
' Allows setting the given Range's NumberFormat(), with undo support.
   Public Class NumberFormatCommand
      Inherits SpreadsheetGear.Windows.Forms.Command

      Public Sub New(ByVal newNumberFormat As String, ByVal range As IRange)
         MyBase.New(range.Worksheet.Workbook)
         _newNumberFormat = newNumberFormat
         _range = range
      End Sub

      Public Overrides ReadOnly Property DisplayText() As String
         Get
            Return "Number Format"
         End Get
      End Property

      Protected Overrides Function Execute() As Boolean

         Try
            ' The current format is stored only when the range reports one as defined; otherwise
            ' _saveNumberFormat stays Nothing.
            If _range.NumberFormatDefined Then
               _saveNumberFormat = _range.NumberFormat
            End If

            _range.NumberFormat = _newNumberFormat
            Return True
         Catch ex As Exception
            MessageBox.Show(ex.Message, DisplayText, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
         End Try
      End Function

      Public Overrides ReadOnly Property UndoSupport() As SpreadsheetGear.Windows.Forms.CommandUndoSupport
         Get
            Return CommandUndoSupport.Supported
         End Get
      End Property

      Private _range As IRange
      Private _newNumberFormat As String
      Private _saveNumberFormat As String
   End Class
End Namespace
