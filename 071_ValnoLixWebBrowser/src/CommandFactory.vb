Imports Renvetro.Views

''' <summary>
''' The HTML editor's commands on one WebBrowser; spell check is the spelling part's command. Ids
''' the editor has no command for (thesaurus, font) get a NullCommand, so the default
''' collection still loads in full.
''' </summary>
<CLSCompliant(False)> _
Public Class CommandFactory
    Inherits ValnoLix.CommandFactory

    ''' <summary>
    ''' Every command made by this factory acts on this one browser.
    ''' </summary>
    Private _webBrowser As System.Windows.Forms.WebBrowser

    Public Sub New(ByVal webBrowser As System.Windows.Forms.WebBrowser)
        _webBrowser = webBrowser
    End Sub

    ''' <summary>
    ''' A new command object is made on each call. The match is case-sensitive, so "Bold" does not
    ''' match "bold".
    ''' </summary>
    Public Overrides Function CreateCommand(ByVal commandID As String) As ICommand
        Select Case commandID
            ' The second argument is the name passed to the document's execCommand. It often
            ' differs from the id: "numbering" becomes "InsertOrderedList" and "decreaseIndent"
            ' becomes "Outdent".
            Case "unselect" : Return New WebBrowserCommand(commandID, "Unselect", _webBrowser)
            Case "copy" : Return New WebBrowserCommand(commandID, "Copy", _webBrowser)
            Case "cut" : Return New WebBrowserCommand(commandID, "Cut", _webBrowser)
            Case "paste" : Return New WebBrowserCommand(commandID, "Paste", _webBrowser)
            Case "undo" : Return New WebBrowserCommand(commandID, "Undo", _webBrowser)
            Case "redo" : Return New WebBrowserCommand(commandID, "Redo", _webBrowser)
            Case "bold" : Return New WebBrowserCommand(commandID, "Bold", _webBrowser)
            Case "underline" : Return New WebBrowserCommand(commandID, "Underline", _webBrowser)
            Case "italic" : Return New WebBrowserCommand(commandID, "Italic", _webBrowser)
            Case "superscript" : Return New WebBrowserCommand(commandID, "Superscript", _webBrowser)
            Case "fontName" : Return New WebBrowserCommand(commandID, "FontName", _webBrowser)
            Case "numbering" : Return New WebBrowserCommand(commandID, "InsertOrderedList", _webBrowser)
            Case "bullets" : Return New WebBrowserCommand(commandID, "InsertUnorderedList", _webBrowser)
            Case "decreaseIndent" : Return New WebBrowserCommand(commandID, "Outdent", _webBrowser)
            Case "increaseIndent" : Return New WebBrowserCommand(commandID, "Indent", _webBrowser)
            Case "alignLeft" : Return New WebBrowserCommand(commandID, "JustifyLeft", _webBrowser)
            Case "alignCenter" : Return New WebBrowserCommand(commandID, "JustifyCenter", _webBrowser)
            Case "alignRight" : Return New WebBrowserCommand(commandID, "JustifyRight", _webBrowser)
            ' True is showUI, so the browser shows its own image dialog. Execute passes Nothing as
            ' args.
            Case "insertImage" : Return New WebBrowserCommand(commandID, "InsertImage", _webBrowser, True)
            Case "insertHyperlink" : Return New WebBrowserCommand(commandID, "CreateLink", _webBrowser, True)
            ' Font size, colour and zoom have their own subclasses. WebBrowserColorCommand, for
            ' one, asks for a colour and passes it as args to "ForeColor".
            Case "fontSize" : Return New WebBrowserFontSizeCommand(commandID, _webBrowser)
            Case "color" : Return New WebBrowserColorCommand(commandID, _webBrowser)
            Case "zoom" : Return New WebBrowserZoomCommand(commandID, "zoom", _webBrowser)
            ' Paste Special reuses the browser's "Paste" command name inside its own subclass.
            Case "pasteSpecial" : Return New WebBrowserPasteSpecialCommand(commandID, "Paste", _webBrowser)
            Case "pasteHTML" : Return New WebBrowserPasteHTMLCommand(commandID, _webBrowser)
            Case "insertSymbol" : Return New WebBrowserInsertSymbolCommand(commandID, _webBrowser)
            ' One class serves both table ids, and the Boolean tells "insertTable" (False) from
            ' "editTable" (True).
            Case "insertTable" : Return New WebBrowserInsertTableCommand(commandID, _webBrowser, False)
            Case "editTable" : Return New WebBrowserInsertTableCommand(commandID, _webBrowser, True)
            ' The four row and column ids share one class, which is given the id itself to tell
            ' the operations apart.
            Case "insertRow", "insertColumn", "deleteRow", "deleteColumn"
                Return New WebBrowserTableCellCommand(commandID, _webBrowser)
            Case "formatParagraph" : Return New WebBrowserFormatParagraphCommand(commandID, _webBrowser)
            ' Spell check receives only the id and is not given the browser.
            Case "spellcheck" : Return New Renvetro.Spellcheck.RS.SpellcheckCommand(commandID)
            ' FindCommand is filled in through an initializer that sets its ID and View, while
            ' FindAndReplaceCommand takes both in its constructor.
            Case "find" : Return New Renvetro.FindAndReplace.FindCommand With {.ID = commandID, .View = _webBrowser}
            Case "findAndReplace" : Return New Renvetro.FindAndReplace.FindAndReplaceCommand(commandID, _webBrowser)
        End Select
        ' Any id not listed, including one in a different case, gets a NullCommand instead of
        ' Nothing. Callers therefore always receive a command object.
        Return New NullCommand(commandID)
    End Function
End Class
