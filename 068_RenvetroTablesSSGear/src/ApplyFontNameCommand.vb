' Sets one font name on every cell in the used range of every worksheet, locked or not, leaving
' size, style and color as they are. Execute holds the workbook set lock for the whole pass and
' reports progress once per worksheet through the wrapping workbook. Any exception is swallowed,
' and the lock is released in Finally.
Imports Renvetro.Views
Imports Renvetro.Tables

''' <summary>
''' Documetn wide command
''' </summary>
''' <remarks></remarks>
Public Class ApplyFontNameCommand
    Implements Renvetro.Views.ICommand

    Private _id As String, _internalWorkbook As SpreadsheetGear.IWorkbook, _workbook As Renvetro.Tables.IWorkbook
    ''' <summary>
    ''' Fixed at construction; unlike the other commands, there is no public field to change it
    ''' before Execute.
    ''' </summary>
    Private _fontName As String

    Public Sub New(ByVal id As String, ByVal fontName As String, ByVal workbook As IWorkbook)
        _id = id
        Me._internalWorkbook = CType(workbook.InternalImplementationObject, SpreadsheetGear.IWorkbook)
        _workbook = workbook
        _fontName = fontName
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
            ' The lock is held until Finally, so other users of the same workbook set wait until
            ' every sheet is done.
            Me.InternalWorkbook.WorkbookSet.GetLock()
            Dim i As Integer
            Dim theItemCount As Integer

            Dim theWorksheet As SpreadsheetGear.IWorksheet
            theItemCount = Me.InternalWorkbook.Worksheets.Count
            i = 0
            For Each theWorksheet In Me.InternalWorkbook.Worksheets
                i = i + 1
                Dim ChangeFontProgressArgs As New System.ComponentModel.ProgressChangedEventArgs(Me.GetProgress(i, theItemCount), "Changing table font...")
                ' Progress is raised before the sheet is processed, so 100 is reported just as the
                ' last sheet starts.
                Me.Workbook.OnProgressChanged(Me, ChangeFontProgressArgs)

                Dim uRange As SpreadsheetGear.IRange
                For Each uRange In theWorksheet.UsedRange

                    ' An exception here stops the whole pass, and sheets already processed keep
                    ' the new name.
                    uRange.Font.Name = Me._fontName

                Next

            Next


        Catch exc As Exception

        Finally
            Me.InternalWorkbook.WorkbookSet.ReleaseLock()
        End Try


    End Sub

    ''' <summary>
    ''' With 3 sheets the values are 33, 67 and 100; the clamp keeps the result at most 100.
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
