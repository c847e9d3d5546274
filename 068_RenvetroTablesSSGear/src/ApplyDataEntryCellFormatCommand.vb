' Gives every unlocked cell in the used range of every worksheet the configured background color,
' font color, and font name, bold, italic and size; unlocked cells are treated as data-entry
' cells. Execute holds the workbook set lock for the whole pass and reports progress once per
' worksheet through the wrapping workbook. Any exception is swallowed, and the lock is released in
' Finally.
Imports System.Drawing
Imports Renvetro.Views
Imports Renvetro.Tables


''' <summary>
''' Documetn wide command
''' </summary>
''' <remarks></remarks>
Public Class ApplyDataEntryCellFormatCommand
    Implements Renvetro.Views.ICommand

    ''' <summary>
    ''' The wrapper receives progress events; the SpreadsheetGear workbook taken from it is the one
    ''' whose cells are edited.
    ''' </summary>
    Private _id As String, _internalWorkbook As SpreadsheetGear.IWorkbook, _workbook As Renvetro.Tables.IWorkbook
    Public Forecolor As Color
    Public Backcolor As Color
    ''' <summary>
    ''' These are read when Execute runs. Font must not be Nothing, since its properties are read
    ''' for every unlocked cell and the resulting exception would end the pass silently.
    ''' </summary>
    Public Font As Font


    Public Sub New(ByVal id As String, ByVal font As Font, ByVal backColor As Color, ByVal foreColor As Color, ByVal workbook As IWorkbook)
        _id = id
        Me._internalWorkbook = CType(workbook.InternalImplementationObject, SpreadsheetGear.IWorkbook)
        _workbook = workbook
        Me.Font = font
        Me.Forecolor = foreColor
        Me.Backcolor = backColor
    End Sub


    Public Function Enabled() As Boolean Implements Renvetro.Views.ICommand.Enabled
        'Always return true according to current requirements..
        Return True
    End Function

    Public Function Enabled(ByVal args As Object) As Boolean Implements Renvetro.Views.ICommand.Enabled
        Return Enabled()
    End Function

    Public Sub Execute() Implements Renvetro.Views.ICommand.Execute
        Try
            Me.InternalWorkbook.WorkbookSet.GetLock()
            Dim i As Integer
            Dim theItemCount As Integer

            Dim theWorksheet As SpreadsheetGear.IWorksheet
            theItemCount = Me.InternalWorkbook.Worksheets.Count
            i = 0
            For Each theWorksheet In Me.InternalWorkbook.Worksheets
                i = i + 1
                Dim ChangeDataEntryColourArgs As New System.ComponentModel.ProgressChangedEventArgs(Me.GetProgress(i, theItemCount), "Loading Table Data...")
                Me.Workbook.OnProgressChanged(Me, ChangeDataEntryColourArgs)

                Dim theRange As SpreadsheetGear.IRange
                For Each theRange In theWorksheet.UsedRange

                    ' Locked cells are left untouched. Sheets added through
                    ' WorksheetCollection.Add start fully unlocked, so all their cells get this
                    ' formatting.
                    If Not theRange.Locked Then
                        'This is data entry
                        theRange.Interior.Color = Me.Backcolor
                        ' Only these four font properties are copied, so underline and strikeout
                        ' of the Font are not applied. Size is copied as a plain number, in
                        ' whatever unit the Font was created with.
                        With theRange.Font
                            .Color = Me.Forecolor
                            .Name = Me.Font.Name
                            .Bold = Me.Font.Bold
                            .Italic = Me.Font.Italic
                            .Size = Me.Font.Size
                        End With
                    End If

                Next

            Next

        Catch exc As Exception

        Finally
            Me.InternalWorkbook.WorkbookSet.ReleaseLock()
        End Try


    End Sub

    ''' <summary>
    ''' Same rounding as the other commands: 2 of 4 sheets gives 50, and 4 of 4 gives 100.
    ''' </summary>
    Private Function GetProgress(ByVal currentItemNumber As Integer, ByVal itemCount As Integer) As Integer
        Dim progress As Integer = CInt(currentItemNumber / itemCount * 100)
        If progress > 100 Then progress = 100
        Return progress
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
