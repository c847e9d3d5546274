' Clears the cells behind a list of defined names in a workbook and reports progress through the
' wrapping workbook as it goes. The constructor stores the id, the name list, the wrapper and the
' SpreadsheetGear workbook it exposes. Execute takes the workbook set lock and resolves each entry
' to one or more defined names. It hands each of those to ExecuteSub, which clears the referenced
' range. Exceptions are swallowed at both levels, and Finally releases the lock whether or not
' clearing succeeds.
Imports Renvetro.Views
Imports SpreadsheetGear

Public Class ClearRangesCommand
    Implements ICommand

    Public Event AfterExecute As ICommand.AfterExecuteEventHandler Implements ICommand.AfterExecute

    Private _id As String
    Private _internalWorkbook As SpreadsheetGear.IWorkbook
    Private _workbook As Renvetro.Tables.IWorkbook

    Private _rangeNames As String()

    Public Sub New(ByVal id As String, ByVal rangeNames As String(), ByVal workbook As Renvetro.Tables.IWorkbook)
        _id = id
        ' The SpreadsheetGear workbook is cached here so Execute can work on it directly. The
        ' wrapper is kept only to raise progress events.
        _internalWorkbook = workbook.InternalImplementationObject
        _workbook = workbook
        _rangeNames = rangeNames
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

            ' count drives the progress percentage. An empty name list skips the loop, so
            ' GetProgress is never called with a zero count.
            Dim count As Integer = Rangenames.Length
            Dim i As Integer = 0

            For Each s As String In Rangenames
                i = i + 1

                Dim args As New System.ComponentModel.ProgressChangedEventArgs(GetProgress(i, count), "Clearing ranges...")
                Workbook.OnProgressChanged(Me, args)


                ' An entry containing an asterisk is a prefix pattern. Only the text before the
                ' first asterisk is kept, so Tbl* clears every defined name that starts with Tbl.
                If s.Contains("*") Then
                    Dim sInternalString As String = Split(s, "*")(0)

                    For Each name As IName In InternalWorkbook.Names
                        If name.Name.StartsWith(sInternalString) Then
                            ExecuteSub(name)
                        End If
                    Next
                Else
                    Dim name As IName = InternalWorkbook.Names(s)
                    If name IsNot Nothing Then
                        ExecuteSub(name)
                    End If
                End If
            Next
        Catch

        Finally
            InternalWorkbook.WorkbookSet.ReleaseLock()
        End Try
    End Sub

    Private Sub ExecuteSub(ByVal definedName As IName)
        Try
            ' A name that does not resolve to a range, or a Clear that fails, raises here. The
            ' exception is swallowed, so one bad name does not stop the remaining ones.
            Dim range As IRange = definedName.RefersToRange
            range.Clear()
        Catch

        End Try

    End Sub

    Public Sub Execute(ByVal args As Object) Implements ICommand.Execute
        Execute()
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

    Public Property Workbook() As IWorkbook
        Get
            Return _workbook
        End Get
        Set(ByVal Value As IWorkbook)
            _workbook = Value
        End Set
    End Property

    Private Property Rangenames() As String()
        Get
            Return _rangeNames
        End Get
        Set(ByVal Value As String())
            _rangeNames = Value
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

    Private Function GetProgress(ByVal currentItemNumber As Integer, ByVal itemCount As Integer) As Integer
        ' The division is done as Double before CInt rounds it. For three names the reported
        ' values are 33, 67 and 100.
        Dim progress As Integer = CInt((currentItemNumber / itemCount) * 100)

        If progress > 100 Then
            progress = 100
        End If

        Return progress
    End Function
End Class
