' Manages the worksheets of one SpreadsheetGear workbook by name: adding, looking up, renaming,
' removing and proposing an unused name. Each method takes the workbook set lock and releases it
' in Finally. Errors are swallowed, so callers get no exception, and Contains answers False when
' the scan fails. RenameWorkSheet can call Add, which takes and releases the lock again inside the
' outer lock.
Imports Renvetro.Tables

Public Class WorksheetCollection
    Implements Renvetro.Tables.IWorksheetCollection
    Private _internalWorkbook As SpreadsheetGear.IWorkbook

    Public Sub New(ByVal workbook As SpreadsheetGear.IWorkbook)
        MyBase.New()
        Me.InternalWorkbook = workbook
    End Sub

    Private Property InternalWorkbook() As SpreadsheetGear.IWorkbook
        Get
            Return _internalWorkbook
        End Get
        Set(ByVal theWorkbook As SpreadsheetGear.IWorkbook)
            _internalWorkbook = theWorkbook
        End Set
    End Property

    Public Sub Add(ByVal sheetName As String) Implements Renvetro.Tables.IWorksheetCollection.Add
        Try
            _internalWorkbook.WorkbookSet.GetLock()
            ' The new sheet exists before it is named. If naming fails, the sheet is deleted and
            ' the error rethrown; the outer Catch then swallows it, so the caller sees neither a
            ' sheet nor an error.
            Dim tempWorksheet = Me.InternalWorkbook.Worksheets.Add()
            ' The sheet already exists here; if setting the name throws, it is deleted again.
            Try
                tempWorksheet.Name = sheetName
            Catch
                tempWorksheet.Delete()
                Throw
            End Try
            ' Every cell of a new sheet is unlocked, so ApplyDataEntryCellFormatCommand treats the
            ' whole sheet as data entry.
            tempWorksheet.Cells.Locked = False

        Catch exc As Exception

        Finally
            _internalWorkbook.WorkbookSet.ReleaseLock()
        End Try
    End Sub

    Public Function Contains(ByVal sheetName As String) As Boolean Implements Renvetro.Tables.IWorksheetCollection.Contains
        Dim returnValue As Boolean = False
        Dim theWorksheet As SpreadsheetGear.IWorksheet

        Try
            _internalWorkbook.WorkbookSet.GetLock()
            For Each theWorksheet In Me.InternalWorkbook.Worksheets
                If theWorksheet.Name = sheetName Then
                    'We found the one.
                    returnValue = True
                    Exit For
                End If
            Next
        Catch exc As Exception

        Finally
            _internalWorkbook.WorkbookSet.ReleaseLock()
        End Try

        Return returnValue
    End Function

    Public Sub RenameWorkSheet(ByVal newName As String, ByVal oldName As String) Implements Renvetro.Tables.IWorksheetCollection.RenameWorkSheet
        Try
            _internalWorkbook.WorkbookSet.GetLock()
            Dim oldNameSheet As SpreadsheetGear.IWorksheet = Nothing
            Dim newNameSheet As SpreadsheetGear.IWorksheet = Nothing
            Dim theWorksheet As SpreadsheetGear.IWorksheet
            'Find both sheets
            Try

                ' The loop does not stop early, so both names are found wherever they sit.
                For Each theWorksheet In Me.InternalWorkbook.Worksheets
                    If theWorksheet.Name = oldName Then
                        oldNameSheet = theWorksheet
                    End If
                    If theWorksheet.Name = newName Then
                        newNameSheet = theWorksheet
                    End If
                Next
            Catch exc As Exception
                'Not a problem as we will check for nothings...
            End Try
            'Now check what we got
            If newNameSheet Is Nothing AndAlso Not oldNameSheet Is Nothing Then
                ' There are three outcomes. If only the old name exists, that sheet is renamed. If
                ' neither exists, a new sheet with the new name is added. If the new name exists,
                ' nothing changes, even when the old sheet is also present.
                oldNameSheet.Name = newName
            ElseIf newNameSheet Is Nothing AndAlso oldNameSheet Is Nothing Then
                'Neither new or old exists
                Me.Add(newName)
            End If
            'Do nothing if the new name exists
        Catch exc As Exception
        Finally
            _internalWorkbook.WorkbookSet.ReleaseLock()
        End Try

    End Sub

    ''' <summary>
    ''' Returns the fixed base name without checking the sheets; only the seeded overload checks for
    ''' uniqueness.
    ''' </summary>
    Public Function GetUniqueWorksheetName() As String Implements Renvetro.Tables.IWorksheetCollection.GetUniqueWorksheetName
        Return "New Table"
    End Function

    Public Function GetUniqueWorksheetName(ByVal seedName As String) As String Implements Renvetro.Tables.IWorksheetCollection.GetUniqueWorksheetName
        Dim alreadyExists As Boolean = True
        If seedName Is Nothing OrElse seedName = "" Then seedName = GetUniqueWorksheetName()
        Dim i As Integer = 0
        Dim newName As String
        ' Candidates are the seed, then the seed followed by 1, 2 and so on. With "Sales" and
        ' "Sales 1" present, the third pass tries "Sales 2" and returns it.
        While alreadyExists = True
            alreadyExists = False
            If i = 0 Then
                newName = seedName
            Else
                newName = seedName & " " & i.ToString
            End If
            Try
                ' The lock covers one candidate scan at a time. An exception during a scan leaves
                ' alreadyExists False, so the current candidate is returned.
                _internalWorkbook.WorkbookSet.GetLock()
                For Each theWorksheet In Me.InternalWorkbook.Worksheets
                    If theWorksheet.Name = newName Then
                        alreadyExists = True
                        Exit For
                    End If
                Next
            Catch exc As Exception
                'Not much can be done.. 
            Finally
                _internalWorkbook.WorkbookSet.ReleaseLock()
            End Try
            i += 1
        End While
        Return newName
    End Function

    Public Sub Remove(ByVal sheetName As String) Implements Renvetro.Tables.IWorksheetCollection.Remove
        Try
            _internalWorkbook.WorkbookSet.GetLock()
            ' Deletes only when the lookup yields a sheet; any exception from the lookup or the
            ' delete is swallowed.
            Dim theWorksheet = Me.InternalWorkbook.Worksheets(sheetName)
            If theWorksheet IsNot Nothing Then
                theWorksheet.Delete()
            End If

        Catch exc As Exception

        Finally
            _internalWorkbook.WorkbookSet.ReleaseLock()
        End Try
    End Sub

End Class
