' Replaces the currency symbol inside every accounting and currency number format of a workbook.
' It also records the new symbol on the wrapping workbook, and in the cell named PS_currencysymbol
' when that name exists. Execute holds the workbook set lock for the whole pass and reads the old
' symbol from that named cell before overwriting it. It then visits each used cell of each
' worksheet, reporting progress once per sheet through the wrapper. Matching formats are rebuilt
' by CreateCurrencyFormatFromPreviousFormat and cached per distinct format string; errors are
' swallowed and the lock is released in Finally.
Imports Renvetro.Views
Imports Renvetro.Tables

''' <summary>
''' Documetn wide command
''' </summary>
''' <remarks></remarks>
Public Class ApplyCurrencyFormatCommand
    Implements Renvetro.Views.ICommand

    ''' <summary>
    ''' The wrapper receives progress events and the new symbol; the SpreadsheetGear workbook taken
    ''' from it is the one whose cells are edited.
    ''' </summary>
    Private _id As String, _internalWorkbook As SpreadsheetGear.IWorkbook, _workbook As Renvetro.Tables.IWorkbook
    ''' <summary>
    ''' Read when Execute runs, so it can still be changed after construction.
    ''' </summary>
    Public CurrencySymbol As String

    Public Sub New(ByVal id As String, ByVal currencySymbol As String, ByVal workbook As Renvetro.Tables.IWorkbook)
        _id = id
        ' CType throws if the wrapper's implementation object is not a SpreadsheetGear workbook,
        ' so that failure surfaces here rather than in Execute.
        Me._internalWorkbook = CType(workbook.InternalImplementationObject, SpreadsheetGear.IWorkbook)
        _workbook = workbook
        Me.CurrencySymbol = currencySymbol
    End Sub


    Public Function Enabled() As Boolean Implements Renvetro.Views.ICommand.Enabled
        'Always return true according to current requirements..
        Return True

    End Function

    Public Function Enabled(ByVal args As Object) As Boolean Implements Renvetro.Views.ICommand.Enabled
        Return Enabled()
    End Function

    Public Sub Execute() Implements Renvetro.Views.ICommand.Execute
        ' Any exception outside the per-cell Try ends the pass silently, and cells already
        ' rewritten keep their new format.
        Try
            'Set the currency symbol of the delay object
            Me.Workbook.CurrencySymbol = Me.CurrencySymbol

            Me.InternalWorkbook.WorkbookSet.GetLock()
            'Read current currency format  symbol
            Dim i As Integer
            ' Fallback old symbol, used when the workbook has no PS_currencysymbol name.
            Dim currentCurrencySymbol As String = "$"
            Dim formatRaw As String
            Dim formatDictionary As New Dictionary(Of String, String)
            Dim ssNameCurrencySymbol As SpreadsheetGear.IName

            ssNameCurrencySymbol = Nothing
            ssNameCurrencySymbol = Me.InternalWorkbook.Names("PS_currencysymbol")
            If ssNameCurrencySymbol IsNot Nothing Then
                ' The old symbol comes from the displayed text of the range's first cell and must
                ' be read before the next line overwrites it; otherwise old and new symbol would
                ' be the same.
                currentCurrencySymbol = ssNameCurrencySymbol.RefersToRange.Cells(0, 0).Text
                ssNameCurrencySymbol.RefersToRange.Value = Me.CurrencySymbol
            End If

            Dim theWorksheet As SpreadsheetGear.IWorksheet
            Dim theItemCount As Integer
            theItemCount = Me.InternalWorkbook.Worksheets.Count
            i = 0
            For Each theWorksheet In Me.InternalWorkbook.Worksheets
                i += 1
                ' Progress is per worksheet, not per cell; with 3 sheets the events carry 33, 67
                ' and 100.
                Dim ChangeCurrecyProgressArgs As New System.ComponentModel.ProgressChangedEventArgs(Me.GetProgress(i, theItemCount), "Changing table currency...")
                Me.Workbook.OnProgressChanged(Me, ChangeCurrecyProgressArgs)

                Dim uRange As SpreadsheetGear.IRange
                For Each uRange In theWorksheet.UsedRange
                    If uRange.NumberFormatDefined Then
                        Select Case uRange.NumberFormatType

                            Case SpreadsheetGear.NumberFormatType.Accounting, SpreadsheetGear.NumberFormatType.Currency
                                formatRaw = uRange.NumberFormat
                                ' InStr returns a position or 0, and Or combines the two integers
                                ' bitwise, so the test is true when the format contains either "$"
                                ' or the old symbol.
                                If InStr(formatRaw, "$") Or InStr(formatRaw, currentCurrencySymbol) Then
                                    Try


                                        'Format cell
                                        If Not formatDictionary.ContainsKey(formatRaw) Then
                                            formatDictionary.Add(formatRaw, Me.CreateCurrencyFormatFromPreviousFormat(formatRaw, currentCurrencySymbol))
                                        End If
                                        ' A failure on one cell is ignored so the remaining cells
                                        ' are still processed.
                                        uRange.NumberFormat = formatDictionary(formatRaw)

                                    Catch ex As Exception
                                        'Never mind
                                    End Try


                                End If
                        End Select
                    End If

                Next

            Next

        Catch exc As Exception

        Finally
            Me.InternalWorkbook.WorkbookSet.ReleaseLock()
        End Try


    End Sub

    ''' <summary>
    ''' CInt rounds the percentage: 1 of 3 gives 33.3, which becomes 33, and 2 of 3 gives 66.7,
    ''' which becomes 67. Execute calls this only inside the sheet loop, so itemCount is at least 1.
    ''' </summary>
    Private Function GetProgress(ByVal currentItemNumber As Integer, ByVal itemCount As Integer) As Integer
        Dim progress As Integer = CInt(currentItemNumber / itemCount * 100)
        If progress > 100 Then progress = 100
        Return progress
    End Function

    Private Function CreateCurrencyFormatFromPreviousFormat(ByVal sFormat As String, ByVal currencySymbolPrevious As String) As String
        Dim quote As String
        ' A symbol longer than one character is wrapped in double quotes so it is shown literally;
        ' if the format already contains it, the format is returned unchanged.
        If Len(Me.CurrencySymbol) > 1 Then
            quote = Chr(34)
            'Don't apply if same symbol (this could be a different symbol format though)
            If InStr(1, sFormat, Me.CurrencySymbol) Then
                Return sFormat
            End If
        Else
            quote = ""
        End If

        ' Existing quotes and backslash escapes are stripped first, so previously quoted or
        ' escaped symbols become plain text the replacements can match.
        sFormat = Replace(sFormat, Chr(34), "")
        sFormat = Replace(sFormat, "\", "")
        ' [Red] is masked case-insensitively so the symbol replacements cannot touch the color
        ' tag; it is restored at the end.
        sFormat = Replace(sFormat, "[Red]", "[***]", , , CompareMethod.Text)
        ' The "$" that opens a bracketed locale tag is masked the same way, so the tag stays intact.
        sFormat = Replace(sFormat, "[$", "[" & Chr(1))
        ' Example: "$#,##0.00" with old symbol "$" and new symbol "EUR" becomes EUR in double
        ' quotes followed by #,##0.00; with new symbol "£" it becomes £#,##0.00.
        sFormat = Replace(sFormat, currencySymbolPrevious, quote & Me.CurrencySymbol & quote)
        'In case  not already done.... dolar
        If InStr(1, Me.CurrencySymbol, "$") = 0 Then
            sFormat = Replace(sFormat, "$", quote & Me.CurrencySymbol & quote)
        End If
        sFormat = Replace(sFormat, "[" & Chr(1), "[$")
        sFormat = Replace(sFormat, "[***]", "[Red]", , , CompareMethod.Text)

        Return sFormat
    End Function

    Public Sub Execute(ByVal args As Object) Implements Renvetro.Views.ICommand.Execute
        Execute()
    End Sub


    Public Property ID() As String Implements Renvetro.Views.ICommand.ID
        Get
            Return Me._id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public Function State() As Boolean Implements Renvetro.Views.ICommand.State
        Return False
    End Function

    Public Function Value() As Object Implements Renvetro.Views.ICommand.Value
        Return Nothing
    End Function

    Public Event AfterExecute As Renvetro.Views.ICommand.AfterExecuteEventHandler Implements Renvetro.Views.ICommand.AfterExecute

    ''' <summary>
    ''' Setting this does not change InternalWorkbook; Execute uses both, so keep them pointing at
    ''' the same document.
    ''' </summary>
    Public Property Workbook() As Renvetro.Tables.IWorkbook
        Get
            Return Me._workbook
        End Get
        Set(ByVal value As Renvetro.Tables.IWorkbook)
            _workbook = value

        End Set
    End Property

    Public Property InternalWorkbook() As SpreadsheetGear.IWorkbook
        Get
            Return Me._internalWorkbook
        End Get
        Set(ByVal value As SpreadsheetGear.IWorkbook)
            _internalWorkbook = value
        End Set
    End Property


End Class
