''' <summary>
''' Insert Table, or with editExistingTable Table Properties of the table around the selection;
''' both go through WebBrowserTableDialog.
''' </summary>
<CLSCompliant(False)> _
Public Class WebBrowserInsertTableCommand
    Inherits WebBrowserCommand

    Private _editExistingTable As Boolean

    Public Sub New(ByVal id As String, ByVal webBrowser As System.Windows.Forms.WebBrowser, ByVal editExistingTable As Boolean)
        MyBase.New(id, id, webBrowser)
        _editExistingTable = editExistingTable
    End Sub

    Public Shared Function GetTableElement(ByVal webBrowser As System.Windows.Forms.WebBrowser) As mshtml.IHTMLTable
        Return TryCast(GetParentElement(webBrowser, "TABLE"), mshtml.IHTMLTable)
    End Function

    ''' <summary>
    ''' Editing needs a table around the selection; inserting only a document.
    ''' </summary>
    Public Overrides Function Enabled() As Boolean
        Try
            If DomDocument Is Nothing Then Return False
            Return Not _editExistingTable OrElse GetTableElement(WebBrowser) IsNot Nothing
        Catch
            Return False
        End Try
    End Function

    Public Overrides Function State() As Boolean
        Return False
    End Function

    Public Overrides Function Value() As Object
        Return Nothing
    End Function

    Public Overrides Sub Execute(ByVal args As Object)
        If Not Enabled() Then Return
        Using dialog As New WebBrowserTableDialog
            dialog.Initialize(WebBrowser, _editExistingTable)
            If dialog.ShowDialog() = DialogResult.OK Then
                WebBrowser.Tag = "dirty"
                OnAfterExecute(Me)
            End If
        End Using
    End Sub
End Class
