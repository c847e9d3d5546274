Imports Renvetro.Data
Imports Renvetro.Data.Command
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Searches, and optionally replaces, text in plan items. It looks first in the browser showing the
''' current item. When UseFindAll is set, it then looks in the Text of other outline nodes, loaded
''' into a standalone HTML document.
''' </summary>
Public Class FindCommand
    Inherits CommandVisitorBase

    Public UseWholeWords As Boolean = False
    Public UseMatchCase As Boolean = False
    Public UseFindAll As Boolean = True
    Public UseReplaceAll As Boolean = False

    ''' <summary>
    ''' Late-bound: FindText, Command, ShowDialog and Activate are resolved at run time.
    ''' </summary>
    Public Dialog As Object

    Private _webBrowser As WebBrowser
    Private _findText As String
    Private _replacementText As String
    Private _originalNode As IOutlineNode
    Private _currentNode As IOutlineNode


    Public Overrides Sub Execute()

        ' The first call opens the dialog modally and marks the command Finished once it closes.
        ' While a dialog is held, calls go to the base traversal. Errors reading the selection are
        ' ignored so the dialog still opens.
        If Me.Dialog Is Nothing Then
            Me.Clear()
            Me.Dialog = New FindDialog

            Me.Dialog.Command = Me

            Dim rgCurrentSelection As mshtml.IHTMLTxtRange

            Try

                If Me.WebBrowser IsNot Nothing Then
                    rgCurrentSelection = GetSelectedRange(Me.WebBrowser)

                    If rgCurrentSelection IsNot Nothing Then
                        Me.Dialog.FindText = rgCurrentSelection.text.Trim()
                    End If
                End If
            Catch
            End Try


            Dim shown As Object = Me.Dialog
            shown.ShowDialog()
            shown.Dispose()

            Me.Finished = True
        Else
            MyBase.Execute()
        End If

    End Sub

    Public Function PerformFindText() As Boolean

        ' Without a start node, the base traversal runs from the beginning. Otherwise the search
        ' continues after the browser selection. If that finds nothing, traversal resumes at
        ' _currentNode when searching all items; otherwise Handled is set to stop. True is
        ' returned when a match was found: in the browser, or at the node the walk stopped on.
        If Me.StartNode Is Nothing Then
            MyBase.Execute()
        Else
            Me.Handled = False

            ' A browser showing no document has no selection to search after, so the walk
            ' goes on from the current node.
            Dim range As mshtml.IHTMLTxtRange = GetSelectedRange(Me.WebBrowser)
            If range Is Nothing OrElse Not PerformFindTextSub(range) Then

                If Me.UseFindAll Then
                    MyBase.Execute(_currentNode)
                Else
                    Me.Handled = True
                    Return False
                End If

            Else
                Return True
            End If

        End If

        Return Me.Handled
    End Function

    ''' <summary>
    ''' Called for each node of the walk. Only items with a Text property are searched, without a
    ''' browser. Under replace-all their matches are replaced and saved and the walk goes on;
    ''' otherwise a match brings the node up in the host, selects the match in its browser, and
    ''' stops the walk at this node.
    ''' </summary>
    Public Overrides Sub ProcessNode(ByVal node As IOutlineNode)
        _currentNode = node
        Dim item As Object = node.GetDataItem()
        If item Is Nothing OrElse item.GetType.GetProperty("Text") Is Nothing Then Return

        If FindTextExistsInDataItem(node) Then
            MyBase.ProcessNode(node)
            Dim range As mshtml.IHTMLTxtRange = GetSelectedRange(Me.WebBrowser)
            If range IsNot Nothing Then
                PerformFindTextSub(range, False)
            End If
            Me.Handled = True
        End If
    End Sub

    Private Function PerformFindTextSub(ByVal rgCurrentSelection As mshtml.IHTMLTxtRange, Optional ByVal MoveToNextWord As Boolean = True) As Boolean
        Dim findcount As Boolean = False
        Dim moved As Integer
        Dim gmFlags As Integer

        gmFlags = 0

        ' findText flags: 2 matches whole words and 4 matches case, so both together give 6.
        If Me.UseWholeWords = True Then
            gmFlags = gmFlags + 2
        End If

        If Me.UseMatchCase = True Then
            gmFlags = gmFlags + 4
        End If

        ' Stepping one word past the selection keeps the last match from being found again. move
        ' returns 0 at the end of the text, which skips the loop and returns False.
        If MoveToNextWord Then
            moved = rgCurrentSelection.move("word", 1)
        Else
            moved = -1
        End If

        Do While moved <> 0 'Loop through the selected text

            ' findText returns a COM Boolean, -1 when found and 0 when not, so Case Else is not
            ' reached.
            moved = rgCurrentSelection.findText(Me.FindText, 1073741823, gmFlags)

            Select Case moved
                Case 0 'There is nothing to move...

                    ' Under replace-all a miss does not return here. moved is 0, so the loop ends
                    ' and findcount reports whether anything was replaced.
                    If Not Me.UseReplaceAll Then
                        Return False
                    End If
                Case -1
                    If Me.UseReplaceAll Then
                        rgCurrentSelection.text = Me.ReplacementText
                        moved = rgCurrentSelection.move("word", 1)
                        findcount = True
                    Else
                        rgCurrentSelection.select()
                        If Me.Dialog IsNot Nothing Then
                            Me.Dialog.Activate()
                        End If
                        rgCurrentSelection.scrollIntoView(True)
                        Return True
                    End If

                Case Else
                    'Do nothing, go to the next instance of the word...

            End Select

        Loop

        Return findcount

    End Function

    ''' <summary>
    ''' The data item must expose a public property named Text. Its HTML is searched in a standalone
    ''' document without a browser.
    ''' </summary>
    Private Function FindTextExistsInDataItem(ByVal node As IOutlineNode) As Boolean

        Me.PlanItem = node.GetDataItem()

        Dim propinfo As PropertyInfo = Me.PlanItem.GetType.GetProperty("Text")

        'pull varible from class 
        Dim strText As String = propinfo.GetValue(Me.PlanItem, Nothing)

        Dim findcount As Boolean = False

        If strText IsNot Nothing Then
            Dim document As mshtml.IHTMLDocument2 = New mshtml.HTMLDocumentClass

            Dim body As mshtml.HTMLBody
            Dim moved As Integer
            Dim gmFlags As Integer
            Dim rgCurrentSelection As mshtml.IHTMLTxtRange

            'Clear part of the document
            document.clear()

            'This will allow us manipulate the find text
            document.write("<HTML>" & strText & "</HTML>")
            document.close()

            body = document.body

            ' A body is neither a WebBrowser nor a TextEditor, so WebBrowser keeps its value.
            Me.View = body

            rgCurrentSelection = body.createTextRange()
            ' Collapsing to the start makes the search cover the whole item.
            rgCurrentSelection.collapse(True)

            gmFlags = 0

            If Me.UseWholeWords = True Then
                gmFlags = gmFlags + 2
            End If

            If Me.UseMatchCase = True Then
                gmFlags = gmFlags + 4
            End If

            moved = -1

            Do While moved <> 0 'Loop through the selected text

                moved = rgCurrentSelection.findText(Me.FindText, 1073741823, gmFlags)

                Select Case moved
                    Case 0 'There is nothing to move...

                        If Not Me.UseReplaceAll Then
                            Return False
                        End If

                    Case -1
                        If Me.UseReplaceAll Then
                            rgCurrentSelection.text = Me.ReplacementText
                            ' Moving one word past the replacement keeps the search out of the
                            ' inserted text, for example when replacing "cat" with "cats".
                            moved = rgCurrentSelection.move("word", 1)
                            findcount = True
                        Else
                            rgCurrentSelection.select()
                            rgCurrentSelection.scrollIntoView(True)
                            Return True
                        End If

                    Case Else
                        'Do nothing, go to the next instance of the word...

                End Select

            Loop

            'If this node had changed data, then save it

            If findcount Then
                'This is a save procedure
                Me.PlanItem.text = body.innerHTML

                ' Only items with at least one replacement are saved. The body's innerHTML leaves
                ' out the <HTML> wrapper added above.
                Me.PlanItem.Save()

            End If
        End If

        ' Under replace-all the result stays False even after a replacement, so ProcessNode lets
        ' the walk go on to the next item.
    End Function


#Region " Properties "
    Public Overrides Property View() As Object
        Get
            Return MyBase.View
        End Get
        Set(ByVal value As Object)
            MyBase.View = value

            If value IsNot Nothing Then
                If TypeOf value Is System.Windows.Forms.WebBrowser Then
                    Me.WebBrowser = value
                ElseIf value.GetType.Name = "TextEditor" Then
                    Dim textEditorType As System.Type = value.GetType()
                    Dim viewerProperty As System.Reflection.PropertyInfo = textEditorType.GetProperty("WebBrowser")

                    Me.WebBrowser = viewerProperty.GetValue(value, Nothing)
                End If
            End If

        End Set

    End Property


    Public Overrides Sub [Clear]()
        MyBase.[Clear]()
        ' Dropping the dialog makes the next Execute open a fresh one. Execute disposes the
        ' dialog once it has closed.
        Me.Dialog = Nothing
        _originalNode = Nothing
        _currentNode = Nothing
    End Sub

#Region " Overrides "

    Public Property FindText() As String
        Get
            Return _findText
        End Get
        Set(ByVal value As String)
            _findText = value
        End Set
    End Property

    Public Property ReplacementText() As String
        Get
            Return _replacementText
        End Get
        Set(ByVal value As String)
            _replacementText = value
        End Set
    End Property


    Public Overrides Property Handled() As Boolean
        Get
            Return MyBase.Handled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Handled = value
        End Set
    End Property

#End Region

    Public Property WebBrowser() As WebBrowser
        Get
            Return _webBrowser
        End Get
        Set(ByVal value As WebBrowser)
            _webBrowser = value
        End Set
    End Property
#End Region

End Class
