' Lets the user jump to a named range chosen from a list read from the workbook's public_names
' range. Execute builds the name list with GetGotoRanges and raises a FilterNamedRanges event so
' handlers can adjust the inherited NamedRanges before it reaches the dialog. A chosen name is
' checked against the workbook under the view lock. If it exists, it is stored in NamedRange and a
' NavigateToNamedRange event asks handlers to move there; otherwise an error message is shown.
Imports SSG = SpreadsheetGear
Imports SSWinForms = SpreadsheetGear.Windows.Forms
Imports Renvetro.Tables.Windows.Forms

Namespace Windows.Forms

Public Class GoToCommand
    Inherits Renvetro.Tables.Windows.Forms.GoToCommand

    Dim _id As String
    Dim _workbookView As SSWinForms.WorkbookView

#Region "Constructors"
    Public Sub New(ByVal id As String, ByVal workbookview As SSWinForms.WorkbookView)
        MyBase.New()
        _id = id
        _workbookView = workbookview
    End Sub
#End Region

#Region "Properties"
    Public Overloads Overrides Function Enabled() As Boolean
        ' Always available, whatever the workbook or selection.
        Return True
    End Function

    Public Overloads Overrides Function Enabled(ByVal args As Object) As Boolean
    End Function

    Public Overloads Overrides Sub Execute()
        ' Cleared first so that a cancelled or invalid choice leaves no earlier target behind.
        NamedRange = Nothing
        Using dlg As New GoToDialog
            NamedRanges = GetGotoRanges()

            OnGoToCommandEvent(Me, New GoToCommandEventArgs(GoToCommandEventArgs.GoToAction.FilterNamedRanges, Me))

            'no named ranges in workbook... 
            If NamedRanges Is Nothing Then
                MsgBox("The workbook is missing the 'public_names' range.  The Goto command is cancelled.")
                Exit Sub
            End If

            ' The dialog lists whatever the filter handlers left in NamedRanges.
            dlg.NamedRanges = NamedRanges

            If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If dlg.GoToReference Is Nothing = False Then
                    Dim name As SSG.IName = Nothing

                    Try
                        _workbookView.GetLock()
                        ' An exception during the lookup leaves name Nothing, which reports the
                        ' name as missing.
                        name = _workbookView.ActiveWorkbook.Names(dlg.GoToReference)

                    Catch ex As Exception

                    Finally
                        _workbookView.ReleaseLock()
                    End Try

                    If name Is Nothing = False Then
                        NamedRange = dlg.GoToReference
                        'Fire a goto command here ...
                        OnGoToCommandEvent(Me, New GoToCommandEventArgs(GoToCommandEventArgs.GoToAction.NavigateToNamedRange, Me))
                    Else
                        MsgBox("The named range '" & dlg.GoToReference & "' does not exist.", MsgBoxStyle.OkOnly, "Goto Error")
                    End If
                End If
            End If
        End Using
    End Sub

#Region " GetGotoRanges "
    Private Function GetGotoRanges() As Dictionary(Of String, String)
        Dim vtable As RangeItem
        vtable = New Workbook(_workbookView.ActiveWorkbook).GetRangeItem("public_names", False)
        ' A fresh dictionary replaces the inherited list on each run, so names never pile up
        ' across runs.
        NamedRanges = New Dictionary(Of String, String)

        Dim i As Integer, key As String

        Try
            If Not vtable Is Nothing Then
                ' Row 0 is skipped; the first-cell text of each later row becomes both the key and
                ' the value.
                For i = 1 To vtable.Rows.Count - 1
                    key = vtable.Rows(i).Cells(0).Text

                    ' A duplicate name is skipped so the rows after it are still read.
                    If Not NamedRanges.ContainsKey(key) Then NamedRanges.Add(key, key)
                Next
            End If

        Catch ex As Exception

        End Try

        ' A read error keeps the names gathered before it.
        Return NamedRanges
    End Function
#End Region


    Public Overloads Overrides Sub Execute(ByVal args As Object)
        ' The argument is ignored.
        Execute()

    End Sub

    Public Overloads Overrides Property ID() As String
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public Overloads Overrides Function State() As Boolean
    End Function

    Public Overloads Overrides Function Value() As Object
    End Function
#End Region


End Class

End Namespace
