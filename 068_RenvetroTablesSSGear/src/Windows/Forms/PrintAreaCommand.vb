Imports SpreadsheetGear

Namespace Windows.Forms

    ''' <summary>
    ''' Sets, shows or clears the print area of a table added by the user. PrintArea is the
    ''' selection's address without its sheet; setPrintArea and clearPrintArea raise AfterExecute,
    ''' through which the host stores the new area with the table.
    ''' </summary>
    Public Class PrintAreaCommand
        Inherits Renvetro.Tables.Windows.Forms.PrintAreaCommand

        Private _id As String
        ''' <summary>
        ''' Chooses what Execute does: "setPrintArea" stores the selection, "showPrintArea" selects
        ''' the stored area, and "clearPrintArea" sets it to Nothing. Any other id changes nothing
        ''' in Execute but still raises AfterExecute, and Enabled then treats it like show or clear.
        ''' </summary>
        Private _workbookViewCommandId As String
        Private _workbookView As SpreadsheetGear.Windows.Forms.WorkbookView
        ''' <summary>
        ''' Holds the stored address string, or Nothing before any set and after a clear. Both
        ''' PrintArea and Value return it.
        ''' </summary>
        Private _printArea As String

        Public Sub New(ByVal id As String, ByVal workbookViewCommandId As String, ByVal workbookview As SpreadsheetGear.Windows.Forms.WorkbookView)
            _id = id
            _workbookViewCommandId = workbookViewCommandId
            _workbookView = workbookview
        End Sub

        ''' <summary>
        ''' Show and clear need an area to act on.
        ''' </summary>
        Public Overrides Function Enabled() As Boolean
            ' When the inherited PrintAreaCommandEnabled is False, no action is enabled, whatever
            ' the id or the stored area.
            If Not PrintAreaCommandEnabled Then Return False
            ' Setting needs no stored area, because it takes its address from the current
            ' selection.
            If _workbookViewCommandId = "setPrintArea" Then Return True
            Return Not String.IsNullOrEmpty(PrintArea)
        End Function

        Public Overrides Function Enabled(ByVal args As Object) As Boolean
            Return Enabled()
        End Function

        Public Overrides Sub Execute()
            ' Execute checks Enabled again, so a direct call cannot show a missing area. Without
            ' this, Range(Nothing) would be asked for.
            If Not Enabled() Then Exit Sub
            Try
                _workbookView.GetLock()
                Select Case _workbookViewCommandId
                    Case "setPrintArea"
                        ' Address gives a string such as "$A$1:$D$20", which later goes back into
                        ' Range when the area is shown.
                        PrintArea = _workbookView.RangeSelection.Address
                    Case "showPrintArea"
                        ' The address is resolved on whichever sheet is active now. If the address
                        ' cannot be parsed, the exception is swallowed and the selection stays as
                        ' it was.
                        _workbookView.RangeSelection = _workbookView.ActiveWorksheet.Range(PrintArea)
                    Case "clearPrintArea"
                        PrintArea = Nothing
                End Select
            Catch
            Finally
                _workbookView.ReleaseLock()
            End Try
            ' Showing only moves the selection, so AfterExecute is raised only for set and clear.
            ' It runs after the lock is released, so handlers run without the lock held.
            If _workbookViewCommandId <> "showPrintArea" Then OnAfterExecute(Me)
        End Sub

        Public Overrides Sub Execute(ByVal args As Object)
            Execute()
        End Sub

        Public Overrides Property ID() As String
            Get
                Return _id
            End Get
            Set(ByVal value As String)
                _id = value
            End Set
        End Property

        Public Overrides Property PrintArea() As String
            Get
                Return _printArea
            End Get
            Set(ByVal value As String)
                _printArea = value
            End Set
        End Property

        Public Overrides Function State() As Boolean
            Return False
        End Function

        Public Overrides Function Value() As Object
            Return _printArea
        End Function
    End Class
End Namespace
