' Clears every used cell, on every worksheet, whose fill color is in a given set. Color strings
' are parsed into a dictionary keyed by the HTML form of each color, with extra hex aliases for a
' few named colors. Execute holds the workbook set lock and compares each cell's fill against
' those keys, reporting progress once per worksheet through the wrapping workbook. Execute(args)
' can replace the color set before it runs.
Imports System.Drawing
Imports Renvetro.Views
Imports SpreadsheetGear

Public Class ClearbackgroundColorsCommand
    Implements ICommand

    Public Event AfterExecute As ICommand.AfterExecuteEventHandler Implements ICommand.AfterExecute

    Private _id As String
    Private _internalWorkbook As SpreadsheetGear.IWorkbook
    Private _workbook As Renvetro.Tables.IWorkbook
    ''' <summary>
    ''' Keys are HTML color strings as produced by ColorTranslator.ToHtml. Only the keys are
    ''' consulted when matching cells.
    ''' </summary>
    Public Colors As New Dictionary(Of String, Color)


    Public Sub New(ByVal id As String, ByVal colors As String(), ByVal workbook As Renvetro.Tables.IWorkbook)
        _id = id
        _internalWorkbook = workbook.InternalImplementationObject
        _workbook = workbook
        InitializeColorsDictionary(colors)
    End Sub

    Private Sub InitializeColorsDictionary(ByVal colors As String())
        ' The set is rebuilt from scratch, so each call replaces the earlier colors instead of
        ' adding to them.
        Me.Colors = New Dictionary(Of String, Color)

        Dim c As Color
        Dim html As String

        For Each s As String In colors
            ' FromHtml runs outside the Try, so a string it cannot parse propagates out of the
            ' constructor or out of Execute(args).
            c = ColorTranslator.FromHtml(s)
            Try
                ' ToHtml returns a name such as Yellow for a named input, but a hex input such as
                ' #FFFF00 stays hex. The cases below add the listed hex key next to the name so
                ' that a fill compared in hex form also matches.
                html = ColorTranslator.ToHtml(c)
                ' A duplicate key makes Add throw. The empty Catch then skips the alias step for
                ' that string and moves on to the next one.
                Me.Colors.Add(ColorTranslator.ToHtml(c), c)

                Select Case html
                    Case "Yellow"
                        If Not Me.Colors.ContainsKey("#FFFF00".ToUpper) Then _
                            Me.Colors.Add("#FFFF00", c)
                    Case "Pink"
                        If Not Me.Colors.ContainsKey("#FF99CC") Then _
                            Me.Colors.Add("#FF99CC", c)
                    Case "Purple"
                        If Not Me.Colors.ContainsKey("#CC99FF") Then _
                            Me.Colors.Add("#CC99FF", c)
                    Case "Orange"
                        If Not Me.Colors.ContainsKey("#FFA500") Then _
                            Me.Colors.Add("#FFA500", c)
                    Case "Green"
                        If Not Me.Colors.ContainsKey("#99CC00") Then _
                            Me.Colors.Add("#99CC00", c)
                    Case "Red"
                        If Not Me.Colors.ContainsKey("#FF0000") Then _
                            Me.Colors.Add("#FF0000", c)
                End Select
            Catch

            End Try
        Next
    End Sub

    Public Function Enabled() As Boolean Implements ICommand.Enabled
        Return True
    End Function

    Public Function Enabled(ByVal args As Object) As Boolean Implements ICommand.Enabled
        Return Enabled()
    End Function

    Public Sub Execute() Implements ICommand.Execute
        Try
            InternalWorkbook.WorkbookSet.GetLock()

            Dim count As Integer = InternalWorkbook.Worksheets.Count
            Dim i As Integer = 0

            For Each w As SpreadsheetGear.IWorksheet In InternalWorkbook.Worksheets
                i = i + 1

                Dim args As New System.ComponentModel.ProgressChangedEventArgs(GetProgress(i, count), "Changing table currency...")
                Workbook.OnProgressChanged(Me, args)

                ' Each cell of the used range is checked on its own. Clear removes the whole cell,
                ' both contents and formatting, not only the fill.
                For Each r As IRange In w.UsedRange
                    If r.Interior.ColorDefined AndAlso Colors.ContainsKey(ColorTranslator.ToHtml(r.Interior.Color)) Then
                        r.Clear()
                    End If
                Next
            Next
        Catch
            ' Failures are rethrown to the caller, and Finally still releases the lock first.
            Throw
        Finally
            InternalWorkbook.WorkbookSet.ReleaseLock()
        End Try
    End Sub

    Public Sub Execute(ByVal args As Object) Implements ICommand.Execute
        ' Any argument other than a string array is ignored, and nothing runs.
        If (TypeOf args Is String()) Then
            InitializeColorsDictionary(CType(args, String()))
            Execute()
        End If
    End Sub

    Public Property ID() As String Implements ICommand.ID
        Get
            Return _id
        End Get
        Set(ByVal Value As String)
            _id = Value
        End Set
    End Property

    Public Function State() As Boolean Implements ICommand.State
        Return False
    End Function

    Public Function Value() As Object Implements ICommand.Value
        Return Nothing
    End Function

    Private Function GetProgress(ByVal currentItemNumber As Integer, ByVal itemCount As Integer) As Integer
        Dim progress As Integer = CInt((currentItemNumber / itemCount) * 100)

        If progress > 100 Then
            progress = 100
        End If

        Return progress
    End Function

    Public Property Workbook() As IWorkbook
        Get
            Return _workbook
        End Get
        Set(ByVal Value As IWorkbook)
            _workbook = Value
        End Set
    End Property


    Public Property InternalWorkbook() As SpreadsheetGear.IWorkbook
        Get
            Return _internalWorkbook
        End Get
        Set(ByVal Value As SpreadsheetGear.IWorkbook)
            _internalWorkbook = Value
        End Set
    End Property
End Class
