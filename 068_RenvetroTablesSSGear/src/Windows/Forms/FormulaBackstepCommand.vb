Imports Renvetro.Views
Imports System.Windows.Forms
Namespace Windows.Forms
''' <summary>
''' Lists the workbook names and cell references found in the formula of the selection's top-left
''' cell, and opens a dialog to jump to each one and back to the original table.
''' </summary>
Public Class FormulaBackstepCommand
    Inherits Renvetro.Tables.Windows.Forms.FormulaBackstepCommand

    Private _id As String
    Private _workbookView As SpreadsheetGear.Windows.Forms.WorkbookView
    ''' <summary>
    ''' Captured at construction. Cell references are resolved against this sheet even if another
    ''' sheet becomes active later.
    ''' </summary>
    Private _worksheet As SpreadsheetGear.IWorksheet


    Public Sub New(ByVal id As String, ByVal workbookview As SpreadsheetGear.Windows.Forms.WorkbookView)
        _id = id
        _workbookView = workbookview
        If Not _workbookView Is Nothing Then
            _worksheet = _workbookView.ActiveWorksheet
        End If
    End Sub

    ''' <summary>
    ''' True only when the top-left cell holds a non-numeric formula starting with "=". Each Exit
    ''' Function, and a Nothing selection, returns False. Finally still releases the lock.
    ''' </summary>
    Public Overrides Function Enabled() As Boolean
        'Determine if the right click goto menu has any ranges to display
        'and determine if the menu item should be visible or not

        'Determine if the currently selected cell has more than one range reference
        Dim sFormula As String
        If Not _workbookView.RangeSelection Is Nothing Then
            Dim bRightClickDisplay As Boolean
            bRightClickDisplay = False
            Try
                _workbookView.GetLock()
                sFormula = _workbookView.RangeSelection.Cells(0, 0).Formula
                If sFormula Is Nothing Then
                    bRightClickDisplay = False
                    Exit Function
                End If
                ' A cell holding the constant 42 has Formula "42", which is not offered.
                If IsNumeric(sFormula) Then
                    bRightClickDisplay = False
                    Exit Function
                End If

                If Microsoft.VisualBasic.Left(sFormula, 1) <> "=" Then
                    bRightClickDisplay = False
                    Exit Function
                End If

                bRightClickDisplay = True

            Catch
            Finally
                _workbookView.ReleaseLock()
            End Try
 
            Return bRightClickDisplay
        End If
    End Function

    Public Overrides Function Enabled(ByVal args As Object) As Boolean
        Return Enabled()
    End Function

    Public Overrides Sub Execute()

        'If the user has right clicked on a cell with at least one valid range reference in the formula
        'launch "Labeled Ranges" dialog showing only those labeled ranges in the workbook referenced
        'by the current cell's formula and allow the user to view each labeled range's location by 
        'selecting it in a list of clickable labels.
        Dim dlgGoto As FormulaBackstepDialog
        dlgGoto = New FormulaBackstepDialog
        Dim GoToItems() As String = Nothing

        'Set the original table info to the current active table but use a property
        'FormulaBackstepCommand property to avoid circular reference
        'later when dialogbox owned by table form is created.

        OriginalTableID = TableID

        'Capture the table definition view (defaults.xml _definition node) before calling 
        'any methods or creating a dialog box
        'This avoids overwriting the original view definition with a view definition that is 
        'set when the dialog box child class is instantiated
        OriginalTableDefinitionViewState = New TableDefinitionViewState(_workbookView)

        'SET THE GOTO RANGES FROM THE SELECTED CELL'S FORMULA
        Dim strFormula As String
        strFormula = Nothing
        Try
            _workbookView.GetLock()
            ' Unlike Enabled, text without a leading "=" is not filtered out here and goes on to
            ' parsing.
            strFormula = _workbookView.RangeSelection.Cells(0, 0).Formula
            If Not strFormula Is Nothing Then
                If IsNumeric(strFormula) Then
                    strFormula = Nothing
                End If
            End If
        Catch
        Finally
            _workbookView.ReleaseLock()
        End Try

        If Not strFormula Is Nothing Then
            GoToItems = GetGotoRanges(strFormula)
        End If

        ' Parsing returns an empty array, not Nothing, when no token resolves, so the dialog still
        ' opens with an empty list.
        If Not GoToItems Is Nothing Then
            dlgGoto.NamedRanges = GoToItems
            dlgGoto.SelectedFormula = strFormula

            'IMPORTANT: SET THIS COMMAND PROPERTY SO THAT UPON CLICKING THE "GOTO" BUTTON 
            'BEFORE DISPLAYING THE DIALOGBOX, THE CODE GOES BACK TO THE
            'PARSERANGES CODE ATTACHED TO THIS COMMAND CLASS
            dlgGoto.FormulaBackstepCommand = Me

            dlgGoto.ShowDialog()
        End If
    End Sub

    Private Function GetGotoRanges(ByVal formula As String) As String()
        'Parse the range names or cells references used in the formula for any formula except a blank.
        'To be valid, names and cell references must be within the current worksheet scope, or local.
        'We do not currently support range names or defined on a workbook or worksheet explorer basis
        Return ParseRangesFromString(formula)

    End Function

    Public Overrides Sub Execute(ByVal args As Object)
        Execute()
    End Sub

    Public Overrides Property [ID]() As String
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public Overrides Function State() As Boolean

    End Function

    Public Overrides Function Value() As Object

    End Function

    ''' <summary>
    ''' GoToRangeReference is set even for Nothing, but navigation is raised only for a non-Nothing
    ''' reference.
    ''' </summary>
    Public Overloads Sub GoToRange(ByVal rangeReference As String)
        'Called by the "goto" command in the context menu
        'Load form's property "GoToRangeReference"; execute event OnNavigateToNamedRange)

        GoToRangeReference = rangeReference

        If Not rangeReference Is Nothing Then
            OnNavigateToNamedRange(Me, New EventArgs)
        End If

    End Sub

    Public Overloads Sub ReturnToOriginalRange()
        OnDisplayOriginalTable(Me, New EventArgs)
    End Sub


    ''' <summary>
    ''' Splits the formula into tokens made of letters, digits, "_", "$", "&amp;", "!" and spaces
    ''' inside quotes. Any other character ends a token. Example: "=Rate*B2" gives the tokens "Rate"
    ''' and "B2". Each token is kept only if it names a workbook name or resolves as a cell on
    ''' _worksheet. The result keeps the order of first appearance.
    ''' </summary>
    Public Overloads Function ParseRangesFromString(ByVal sStringToParse As String) As String()

        Dim bInName As Boolean
        Dim colRanges As Collection
        colRanges = New Collection

        If Microsoft.VisualBasic.Left(sStringToParse, 1) = "=" Then
            sStringToParse = Microsoft.VisualBasic.Right(sStringToParse, Len(sStringToParse) - 1)
        End If


        'A quote means begin or end of string;  if in text string, ignore parsing.
        bInName = False

        'NOTE: Ranges can be passed as references to a function.
        'AVERAGE(January!B8:M!B8)
        'Range names and cell references cannot begin with numbers.

        'SPACES ARE IMPORTANT WITHOUT SHEET QUOTES

        Dim m As Long
        Dim k As Long
        Dim i As Integer
        Dim strChar As String
        Dim sNamedRangeParsed As String
        sNamedRangeParsed = ""
        k = Microsoft.VisualBasic.Len(sStringToParse)
        For m = 1 To k
            strChar = Microsoft.VisualBasic.Mid(sStringToParse, m, 1)

            Select Case strChar
                Case "a" To "z", "A" To "Z"
                    sNamedRangeParsed = sNamedRangeParsed & strChar
                Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9
                    sNamedRangeParsed = sNamedRangeParsed & strChar
                Case "_", "$", "&", "!" 'IF NOT STRING AND NOT NUMBER AND NOT UNDERSCORE then evaluate
                    If sNamedRangeParsed = "" And strChar = "&" Then
                        'Exclude worksheet values e.g., ".....&ActiveX!A8....then ignore ActiveX!(As the worksheet Code)
                    Else
                        sNamedRangeParsed = sNamedRangeParsed & strChar
                    End If
                Case "'" 'A quote means begin or end of string;  if in text string enclosed in quotes, ignore parsing.
                    ' Toggling on each quote keeps a sheet name such as 'My Sheet'!A1 together as
                    ' one token across its space.
                    bInName = Not bInName
                    'Append to the name...
                    sNamedRangeParsed = sNamedRangeParsed & strChar
                Case " "
                    'If in "string" name and check space has not been appended earlier
                    'SPACES ARE IMPORTANT
                    If strChar = " " And bInName Then
                        sNamedRangeParsed = sNamedRangeParsed & strChar
                    Else
                        'If bad character, determine if a valid name and reset string...
                        '******  Add name if valid and NOT duplicate *******
                        ParseRangesFromStringSub(sNamedRangeParsed, colRanges)
                        'if unqiue & valid named range, add name
                        'Else throw away string because bogus
                        sNamedRangeParsed = ""
                        ' A space outside quotes ends the token, so the quote state starts over
                        ' for the next token.
                        bInName = False
                    End If
                Case Else
                    'If bad character, determine if a valid name and reset string...
                    '******  Add name if valid and NOT duplicate *******
                    ParseRangesFromStringSub(sNamedRangeParsed, colRanges)
                    'if unqiue & valid named range, add name
                    'Else throw away string because bogus
                    sNamedRangeParsed = ""
                    bInName = False
            End Select
        Next m

        'Evaluate the last name...
        ParseRangesFromStringSub(sNamedRangeParsed, colRanges)

        Dim strNamedRanges() As String
        ' With no ranges, Count is 0 and ReDim(-1) makes an empty array.
        ReDim strNamedRanges(colRanges.Count - 1)
        For i = 1 To colRanges.Count
            strNamedRanges(i - 1) = colRanges(i)
        Next

        Return strNamedRanges
    End Function
    ''' <summary>
    ''' Drops empty tokens, the listed keywords (compared in lower case), numeric tokens and tokens
    ''' already collected. A token is added under its own text as the key, which is what Contains
    ''' checks.
    ''' </summary>
    Private Sub ParseRangesFromStringSub(ByVal sRangeName As String, ByRef colRanges As Collection)

        Dim vbaName As SpreadsheetGear.IName
        Dim vbaRange As SpreadsheetGear.IRange

        'Exclude known formula function terms...
        Select Case LCase(sRangeName)
            Case Is = "" 'Do nothing
            Case Is = "if"
            Case Is = "then"
            Case Is = "else"
            Case Is = "or"
            Case Is = "not"
            Case Is = "and"
            Case Is = "true"
            Case Is = "false"
            Case Else
                'if unqique & valid named range, add name
                'Else throw away string because bogus

                If Not IsNumeric(sRangeName) Then
                    If Not colRanges.Contains(sRangeName) Then
                        'MOVED FROM COLLECTION ROUTINE
                        vbaName = Nothing
                        Try
                            ' The view lock is taken for each token that gets this far.
                            _workbookView.GetLock()
                            vbaName = _workbookView.ActiveWorkbook.Names(sRangeName)
                            If Not vbaName Is Nothing Then
                                colRanges.Add(sRangeName, sRangeName)
                            Else
                                'Check for named range in table set by table author
                                '...for example "Table" cell for storing table code
                                vbaRange = Nothing
                                Try
                                    ' An exception here leaves vbaRange Nothing, so a token that
                                    ' does not resolve as a cell is dropped.
                                    vbaRange = _worksheet.Cells(sRangeName)
                                Catch err As Exception

                                End Try
                                If Not vbaRange Is Nothing Then
                                    colRanges.Add(sRangeName, sRangeName)
                                End If
                            End If
                        Catch
                        Finally
                            _workbookView.ReleaseLock()
                        End Try
                    End If
                End If
        End Select

    End Sub
End Class
End Namespace
