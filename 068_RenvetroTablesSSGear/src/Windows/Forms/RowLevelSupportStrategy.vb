' Reads per-row metadata kept in fixed worksheet columns: a help identifier and an insert rule.
' Each value is the displayed text of the cell in the configured column, on the row of the range's
' top-left cell. Both reads hold the workbook set lock and return Nothing if the range is missing
' or the read fails.
Namespace Windows.Forms
    Public Class RowLevelSupportStrategy
        Private _rowHelpColumn As Integer

        Private _rowInsertRuleColumn As Integer

        Public Sub New(ByVal rowHelpColumn As Integer, ByVal rowInsertRuleColumn As Integer)
            _rowHelpColumn = rowHelpColumn
            _rowInsertRuleColumn = rowInsertRuleColumn
        End Sub

        Public Function GetRowHelpID(ByVal range As SpreadsheetGear.IRange) As String
            If range Is Nothing Then
                Return Nothing
            End If
            Dim ret As String = Nothing
            Try
                range.WorkbookSet.GetLock()
                ' The column index is zero-based within the row, so a _rowHelpColumn of 3 reads
                ' column D.
                ret = range(0, 0).EntireRow(0, _rowHelpColumn).Text
            Catch ex As Exception
                ' do nothing
            Finally
                range.WorkbookSet.ReleaseLock()
            End Try
            Return ret
        End Function

        Public Function GetInsertRule(ByVal range As SpreadsheetGear.IRange) As String
            ' An insert-rule column of 0 means no rules are kept, so column A can never supply
            ' one.
            If range Is Nothing Or _rowInsertRuleColumn = 0 Then
                Return Nothing
            End If
            Dim ret As String = Nothing
            Try
                range.WorkbookSet.GetLock()
                ret = range(0, 0).EntireRow(0, _rowInsertRuleColumn).Text
            Catch ex As Exception
                ' do nothing
            Finally
                range.WorkbookSet.ReleaseLock()
            End Try
            Return ret
        End Function


    End Class
End Namespace
