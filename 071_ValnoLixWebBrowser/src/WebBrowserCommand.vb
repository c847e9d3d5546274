Imports Renvetro.Views

''' <summary>
''' Runs one of the browser's editing commands (execCommand) on the WebBrowser's document, such as
''' "Bold" or "JustifyCenter". Enabled, State and Value ask the document; with no document they
''' are False and Nothing. A command that changes the document marks the browser's Tag "dirty".
''' </summary>
<CLSCompliant(False)> _
Public Class WebBrowserCommand
    Implements ICommand

    Public Event AfterExecute(ByVal sender As Object) Implements ICommand.AfterExecute

    Private _id As String
    Private _webBrowserCommandId As String
    Private _webBrowser As System.Windows.Forms.WebBrowser
    Private _showUI As Boolean

    Public Sub New(ByVal id As String, ByVal webBrowserCommandId As String, ByVal webBrowser As System.Windows.Forms.WebBrowser)
        Me.New(id, webBrowserCommandId, webBrowser, False)
    End Sub

    ''' <summary>
    ''' showUI lets the browser show its own dialog, as for InsertImage and CreateLink.
    ''' </summary>
    Public Sub New(ByVal id As String, ByVal webBrowserCommandId As String, ByVal webBrowser As System.Windows.Forms.WebBrowser, ByVal showUI As Boolean)
        _id = id
        _webBrowserCommandId = webBrowserCommandId
        _webBrowser = webBrowser
        _showUI = showUI
    End Sub

    Public Property ID() As String Implements ICommand.ID
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public ReadOnly Property WebBrowserCommandId() As String
        Get
            Return _webBrowserCommandId
        End Get
    End Property

    Public ReadOnly Property WebBrowser() As System.Windows.Forms.WebBrowser
        Get
            Return _webBrowser
        End Get
    End Property

    ''' <summary>
    ''' The MSHTML document behind the browser, or Nothing while no document is loaded.
    ''' </summary>
    Protected ReadOnly Property DomDocument() As Object
        Get
            If _webBrowser Is Nothing OrElse _webBrowser.Document Is Nothing Then Return Nothing
            Return _webBrowser.Document.DomDocument
        End Get
    End Property

    Public Overridable Function Enabled() As Boolean Implements ICommand.Enabled
        Try
            Dim doc As Object = DomDocument
            Return doc IsNot Nothing AndAlso CBool(doc.queryCommandEnabled(_webBrowserCommandId))
        Catch
            Return False
        End Try
    End Function

    Public Overridable Function Enabled(ByVal args As Object) As Boolean Implements ICommand.Enabled
        Return Enabled()
    End Function

    Public Overridable Function State() As Boolean Implements ICommand.State
        Try
            Dim doc As Object = DomDocument
            Return doc IsNot Nothing AndAlso CBool(doc.queryCommandState(_webBrowserCommandId))
        Catch
            Return False
        End Try
    End Function

    Public Overridable Function Value() As Object Implements ICommand.Value
        Try
            Dim doc As Object = DomDocument
            If doc Is Nothing Then Return Nothing
            Return doc.queryCommandValue(_webBrowserCommandId)
        Catch
            Return Nothing
        End Try
    End Function

    Public Overridable Sub Execute() Implements ICommand.Execute
        Execute(Nothing)
    End Sub

    Public Overridable Sub Execute(ByVal args As Object) Implements ICommand.Execute
        If _webBrowser.Document Is Nothing Then Return
        _webBrowser.Document.ExecCommand(_webBrowserCommandId, _showUI, args)
        ' Copying or clearing the selection leaves the document as it was.
        Select Case _webBrowserCommandId
            Case "Copy", "Unselect"
            Case Else
                _webBrowser.Tag = "dirty"
        End Select
        OnAfterExecute(Me)
    End Sub

    Public Sub OnAfterExecute(ByVal sender As Object)
        RaiseEvent AfterExecute(sender)
    End Sub

    ''' <summary>
    ''' The nearest element around the selection with the given tag name (such as "TABLE", "TR",
    ''' "TD" or "P"), or Nothing.
    ''' </summary>
    Public Shared Function GetParentElement(ByVal webBrowser As System.Windows.Forms.WebBrowser, ByVal tagName As String) As mshtml.IHTMLElement
        If webBrowser Is Nothing OrElse webBrowser.Document Is Nothing Then Return Nothing
        Dim doc As mshtml.IHTMLDocument2 = webBrowser.Document.DomDocument
        Dim range As mshtml.IHTMLTxtRange = TryCast(doc.selection.createRange(), mshtml.IHTMLTxtRange)
        If range Is Nothing Then Return Nothing

        Dim element As mshtml.IHTMLElement = range.parentElement()
        Do While element IsNot Nothing AndAlso String.Compare(element.tagName, tagName, True) <> 0
            element = element.parentElement
        Loop
        Return element
    End Function
End Class
