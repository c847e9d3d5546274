' Implements a paste-special command for a WinForms WebBrowser used as an editor. Calling Execute
' with no argument shows a PasteSpecialDialog and, on OK, calls Execute again with the chosen
' PasteSpecialType. That call marks the browser's Tag as "dirty", pastes by one of three routes
' and then raises AfterExecute. Enabled asks the browser's DOM document whether "paste" is
' currently allowed.
Imports Renvetro.Views
Imports System.Windows.Forms

Public Class WebBrowserPasteSpecialCommand
    Implements ICommand

    Public UseWordCaption As Boolean = False

    Public Sub New(ByVal id As String, ByVal webBrowserCommandId As String, ByVal webBrowser As System.Windows.Forms.WebBrowser)
        _id = id
        _webBrowserCommandId = webBrowserCommandId
        _webBrowser = webBrowser
    End Sub

    Public Function Enabled() As Boolean _
                        Implements Views.ICommand.Enabled
        ' Any failure while querying the document, such as no document being loaded yet, reports
        ' the command as disabled.
        Try
            Return CBool(_webBrowser.Document.DomDocument.queryCommandEnabled("paste"))
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The argument is ignored, so enablement never depends on what is being pasted.
    ''' </summary>
    Public Function Enabled(ByVal args As Object) As Boolean _
                        Implements Views.ICommand.Enabled

        Return Enabled()
    End Function

    Public Overridable Sub Execute() _
                                            Implements Views.ICommand.Execute

        ' Only an OK result pastes. The Using block disposes the dialog on every path.
        Using dialog = New PasteSpecialDialog
            dialog.UseWordCaption = UseWordCaption
            If dialog.ShowDialog = DialogResult.OK Then
                Execute(dialog.PasteSpecialType)
            End If
        End Using
    End Sub

    Public Overridable Sub Execute(ByVal args As Object) _
                                                      Implements Views.ICommand.Execute
        ' A Nothing argument means no paste type was chosen yet, so the dialog path is taken
        ' instead.
        If args Is Nothing Then
            Execute()
            Exit Sub
        End If

        ' The Tag is set before the type check, so any non-Nothing argument marks the browser as
        ' edited.
        WebBrowser.Tag = "dirty"

        If TypeOf args Is PasteSpecialType Then
            Dim HTMLDoc = WebBrowser.Document
            Dim HTMLDoc2 As mshtml.IHTMLDocument2 = WebBrowser.Document.DomDocument
            Dim txtRange = DirectCast(HTMLDoc2.selection.createRange, mshtml.IHTMLTxtRange)

            Select Case CType(args, PasteSpecialType)
                Case PasteSpecialType.FilteredText

                    ' Both flavors are read before Clear, because Clear removes every format. Only
                    ' RTF, or plain text when there is no RTF, is put back, so the browser's paste
                    ' sees no other clipboard formats.
                    Dim tmp = Clipboard.GetText(TextDataFormat.Rtf)
                    Dim tmp2 = Clipboard.GetText(TextDataFormat.Text)
                    Clipboard.Clear()
                    If Not String.IsNullOrEmpty(tmp) Then
                        Clipboard.SetText(tmp, TextDataFormat.Rtf)
                    ElseIf tmp2 IsNot Nothing Then
                        Clipboard.SetText(tmp2, TextDataFormat.Text)
                    End If
                    Me._webBrowser.Document.ExecCommand("paste", False, Nothing)

                    ' After the paste, the plain text is written back if the clipboard holds none.
                    If Not Clipboard.ContainsText(TextDataFormat.Text) AndAlso Not String.IsNullOrEmpty(tmp2) Then
                        Clipboard.SetText(tmp2, TextDataFormat.Text)
                    End If
                Case PasteSpecialType.FormattedText
                    Me._webBrowser.Document.ExecCommand("paste", False, Nothing)
                Case PasteSpecialType.UnformattedText

                    ' Assigning the selection range's text bypasses the browser's paste, so the
                    ' text goes in as literal characters without markup.
                    If Clipboard.ContainsText Then
                        txtRange.text = Clipboard.GetText
                    End If
            End Select
        End If
        ' Raised whenever args is non-Nothing, even when it is not a PasteSpecialType and nothing
        ' was pasted.
        OnAfterExecute(Me)
    End Sub

    Private _id As String

    Public Property ID() As String _
                      Implements Views.ICommand.ID
        Get
            Return _id
        End Get

        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public Function State() As Boolean _
                    Implements Views.ICommand.State
        Return False
    End Function

    Public Function Value() As Object _
                        Implements Views.ICommand.Value
        Return Nothing
    End Function


    Private _webBrowserCommandId As String
    Private _webBrowser As System.Windows.Forms.WebBrowser
    Public ReadOnly Property WebBrowser() As System.Windows.Forms.WebBrowser
        Get
            Return _webBrowser
        End Get
    End Property

    Public Event AfterExecute(ByVal sender As Object) Implements Views.ICommand.AfterExecute

    Public Sub OnAfterExecute(ByVal sender As Object)
        RaiseEvent AfterExecute(sender)
    End Sub
End Class
