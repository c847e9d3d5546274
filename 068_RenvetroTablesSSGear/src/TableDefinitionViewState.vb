''' <summary>
''' Captures and restores a spreadsheet view's selection and scroll position, so a table view can
''' reopen where the user left it. The view constructor records the selected range address, the
''' active pane's index and that pane's scroll origin while holding the view lock. Display later
''' applies them to the active worksheet of a view, also under the lock. The shared SetActiveRange
''' and GetActiveRange handle only the selection, reducing a multi-area address to its first area
''' and dropping any sheet prefix. Every method releases the lock in a Finally block and swallows
''' exceptions, so a failure part way leaves the state partly set.
''' </summary>
Public Class TableDefinitionViewState
    Implements Definitions.ITableDefinitionViewState

    Public Sub New(ByVal activePaneIndex As Integer, ByVal scrollColumn As Integer, ByVal scrollRow As Integer, ByVal address As String)
        Me.ActivePaneIndex = activePaneIndex
        Me.ScrollColumn = scrollColumn
        Me.ScrollRow = scrollRow
        Me.Address = address
    End Sub

    Public Sub New(ByVal view As SpreadsheetGear.Windows.Forms.WorkbookView)
        ' If the view or its selection is missing, every field keeps its default (zero or
        ' Nothing), and Display then does nothing because Address is Nothing.
        If view Is Nothing Then
            Return
        End If
        If view.RangeSelection Is Nothing Then
            Return
        End If
        Try
            view.GetLock()
            ' Uses a relative A1 address in external form, which can carry a sheet prefix before
            ' '!'; a multi-area selection comes back as a comma-separated list.
            Address = view.RangeSelection.GetAddress(False, False, SpreadsheetGear.ReferenceStyle.A1, True, Nothing)
            Dim pane As SpreadsheetGear.IPane = view.ActiveWorksheetWindowInfo.ActivePane
            ActivePaneIndex = pane.Index
            ScrollColumn = pane.ScrollColumn
            ScrollRow = pane.ScrollRow
            pane = Nothing
        Catch ex As Exception
            ' nop
        Finally
            view.ReleaseLock()
        End Try
    End Sub

    Public Sub Display(ByVal view As SpreadsheetGear.Windows.Forms.WorkbookView)
        If Address Is Nothing Then
            Return
        End If

        ' for now, just take the first address in a union
        If Address.Contains(",") Then
            ' The trimmed address is stored back, so Address stays single-area after the first
            ' Display; for example, A1:B2,D4 becomes A1:B2.
            Address = Address.Split(CType(",", Char))(0)
        End If
        Try
            view.GetLock()
            Dim rangeA1 As String
            ' Only the text after '!' is used, so the range is always resolved on the currently
            ' active worksheet, not on the sheet named in the address.
            If Address.Contains("!") Then
                rangeA1 = Split(Address, "!")(1)
                view.RangeSelection = view.ActiveWorksheet.Range(rangeA1)
            Else
                view.RangeSelection = view.ActiveWorksheet.Range(Address)
            End If

            ' The pane is looked up by the saved index, which assumes the view still has the pane
            ' layout it had when the state was captured.
            Dim pane As SpreadsheetGear.IPane = view.ActiveWorksheetWindowInfo.Panes(ActivePaneIndex)
            ' The order of these assignments is important because both persierve the row being displayed.
            pane.ScrollColumn = ScrollColumn
            pane.ScrollRow = ScrollRow
            pane = Nothing
        Catch ex As Exception
            ' nop
        Finally
            view.ReleaseLock()
        End Try
    End Sub

    Public Shared Sub SetActiveRange(ByVal view As SpreadsheetGear.Windows.Forms.WorkbookView, ByVal address As String)
        ' A Nothing or empty address is ignored, and an address that fails to resolve ends in the
        ' Catch without changing anything.
        If address Is Nothing OrElse address = "" Then
            Return
        End If
        Try
            view.GetLock()
            If address.Contains("!") Then
                Dim rangeA1 As String = Split(address, "!")(1)
                view.RangeSelection = view.ActiveWorksheet.Range(rangeA1)
            Else
                view.RangeSelection = view.ActiveWorksheet.Range(address)
            End If
        Catch ex As Exception
            ' nop
        Finally
            view.ReleaseLock()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first area of the selection without its sheet prefix; for example,
    ''' Sheet1!A1:B2,D4 gives A1:B2. If reading the selection fails, it returns Nothing.
    ''' </summary>
    Public Shared Function GetActiveRange(ByVal view As SpreadsheetGear.Windows.Forms.WorkbookView) As String
        Dim address As String = Nothing
        Try
            view.GetLock()
            address = view.RangeSelection.GetAddress(False, False, SpreadsheetGear.ReferenceStyle.A1, True, Nothing)
            If address.Contains(",") Then
                address = address.Split(CChar(","))(0)
            End If
        Catch ex As Exception
            ' nop
        Finally
            view.ReleaseLock()
        End Try
        ' Runs after the lock is released because it only touches the local string; the Nothing
        ' test covers a read that failed.
        If address IsNot Nothing AndAlso address.Contains("!") Then
            address = Split(address, "!")(1)
        End If
        Return address
    End Function

    Private _activePaneIndex As Integer

    Private _address As String


    Private _scrollColumn As Integer

    Private _scrollRow As Integer

    Public Property ActivePaneIndex() As Integer Implements Definitions.ITableDefinitionViewState.ActivePaneIndex
        Get
            Return _activePaneIndex
        End Get
        Set(ByVal Value As Integer)
            _activePaneIndex = Value
        End Set
    End Property

    Public Property Address() As String Implements Definitions.ITableDefinitionViewState.Address
        Get

            Return _address

        End Get
        Set(ByVal Value As String)

            _address = Value

        End Set
    End Property


    ''' <summary>
    ''' Sets a value to determine open scroll location.
    ''' </summary>
    Public Property ScrollColumn() As Integer Implements Definitions.ITableDefinitionViewState.ScrollColumn
        Get
            Return _scrollColumn
        End Get
        Set(ByVal Value As Integer)
            _scrollColumn = Value
        End Set
    End Property


    ''' <summary>
    ''' Sets a value to determine open scroll location.
    ''' </summary>
    Public Property ScrollRow() As Integer Implements Definitions.ITableDefinitionViewState.ScrollRow
        Get
            Return _scrollRow
        End Get
        Set(ByVal Value As Integer)
            _scrollRow = Value
        End Set
    End Property



End Class
