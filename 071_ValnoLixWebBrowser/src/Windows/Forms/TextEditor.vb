' Hosts a WebBrowser in design mode as an HTML editing control and exposes it through the
' IEditorView and IHTMLEditor interfaces. When a document finishes loading, a nested COM event
' sink is attached to the MSHTML document, and its keystroke, table and selection events become
' dirty-state changes and SelectionChange notifications. Dirty state combines three sources that
' the handlers keep in step: the _isDirty flag, a "dirty" marker in WebBrowser1.Tag, and a
' comparison of the live body markup with the snapshot taken when BodyInnerHTML was last set.
' Editing actions go through a CommandCollection that is built on first use and also drives the
' state of context-menu items. The body style is written into the document as inline styles on the
' body element plus one paragraph rule in the first stylesheet.
Imports Renvetro.Data
Imports System.ComponentModel
Imports Renvetro.Data.Styles
Imports Renvetro.Views
Imports Renvetro.Editor

Namespace Windows.Forms
    <CLSCompliant(False)> _
    Partial Public Class TextEditor
        Inherits System.Windows.Forms.UserControl
        Implements IEditorView
        Implements IHTMLEditor

#Region "fields"
        ''' <summary>
        ''' Raised by OnNavigate, which passes on the sender and arguments it receives unchanged.
        ''' </summary>
        Public Event Navigate As NavigateDelegate Implements IEditorView.Navigate
        Public Event Navigated(ByVal sender As Object) Implements IHTMLEditor.Navigated
        Public Event SelectionChange(ByVal sender As Object) Implements IEditorView.SelectionChange
        Public Event NotifySave(ByVal sender As Object, ByVal e As System.EventArgs) Implements IEditorView.NotifySave
        Public Event IsDirtyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IEditorView.IsDirtyChanged
        Public Event NotifyRefresh(ByVal sender As Object, ByVal e As System.EventArgs) Implements IEditorView.NotifyRefresh
        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements IEditorView.PropertyChanged
        Public Event AfterEditorInitialized(ByVal sender As Object) Implements IEditorView.AfterEditorInitialized
        Private _designMode As Boolean = False
        ''' <summary>
        ''' Declared WithEvents so _commands_AfterExecute keeps following whichever collection is
        ''' assigned, including one replaced through the Commands setter.
        ''' </summary>
        Private WithEvents _commands As CommandCollection
        Private _isDirty As Boolean = False
        Private cookie As Integer = -1
        ''' <summary>
        ''' Connection point the sink was advised on, kept so UnadviseDocumentEvents can detach from
        ''' the same document later.
        ''' </summary>
        Private icp As System.Runtime.InteropServices.ComTypes.IConnectionPoint
        ''' <summary>
        ''' Created once and reused for every loaded document; WithEvents wires its relayed events
        ''' to the Document_On* handlers below.
        ''' </summary>
        Private WithEvents _ieHTMLDocumentEvents As IEHTMLDocumentEvents
        ''' <summary>
        ''' WithEvents so the Opening handler follows whatever menu the ContextMenuStrip property
        ''' last received.
        ''' </summary>
        Private WithEvents _contextMenuStrip As ContextMenuStrip
        Private _bodyStyle As StyleItem
        Private _defaultParagraphFormat As ParagraphFormat
        Private _bodyStyleInitialized As Boolean = False
        ''' <summary>
        ''' Body markup read back right after BodyInnerHTML was set; Nothing means no snapshot, and
        ''' every comparison against it is then skipped.
        ''' </summary>
        Private _cachedBodyInnerHTML As String

#End Region

        ''' <summary>
        ''' Implements IObserver.Update with an empty body; the control's observer work goes through
        ''' OnNavigate and OnPropertyChanged.
        ''' </summary>
        Private Sub Update() Implements IObserver.Update

        End Sub

        ''' <summary>
        ''' COM sink for HTMLDocumentEvents2. Only cell change, double click, key down, row delete,
        ''' row insert and selection change are relayed as .NET events; the other handlers do
        ''' nothing, and those returning Boolean return True so MSHTML goes on with its default
        ''' action.
        ''' </summary>
        <CLSCompliant(False)> _
        Public Class IEHTMLDocumentEvents
            Implements mshtml.HTMLDocumentEvents2

            ''' <summary>
            ''' These events run on the browser's callbacks and reach the TextEditor through its
            ''' WithEvents field.
            ''' </summary>
            Event Document_OnSelectionChange(ByVal pEvtObj As mshtml.IHTMLEventObj)
            Event Document_OnKeyDown(ByVal pEvtObj As mshtml.IHTMLEventObj)
            Event Document_OnRowsDelete(ByVal pEvtObj As mshtml.IHTMLEventObj)
            Event Document_OnRowsInserted(ByVal pEvtObj As mshtml.IHTMLEventObj)
            Event Document_OnCellChange(ByVal pEvtObj As mshtml.IHTMLEventObj)
            Event Document_OnDblClick(ByVal pEvtObj As mshtml.IHTMLEventObj)

            Public Sub onactivate(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onactivate
            End Sub

            Public Sub onafterupdate(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onafterupdate
            End Sub

            Public Function onbeforeactivate(ByVal pEvtObj As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onbeforeactivate
                Return True
            End Function

            Public Function onbeforedeactivate(ByVal pEvtObj As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onbeforedeactivate
                Return True
            End Function

            Public Sub onbeforeeditfocus(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onbeforeeditfocus
            End Sub

            Public Function onbeforeupdate(ByVal pEvtObj As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onbeforeupdate
                Return True
            End Function

            Public Sub oncellchange(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.oncellchange
                RaiseEvent Document_OnCellChange(pEvtObj)
            End Sub

            Public Function onclick(ByVal pEvtObj As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onclick
                Return True
            End Function

            Public Function oncontextmenu(ByVal pEvtObj As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.oncontextmenu
                Return True
            End Function

            Public Function oncontrolselect(ByVal pEvtObj As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.oncontrolselect
                Return True
            End Function

            Public Sub ondataavailable(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.ondataavailable
            End Sub

            Public Sub ondatasetchanged(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.ondatasetchanged
            End Sub

            Public Sub ondatasetcomplete(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.ondatasetcomplete
            End Sub

            Public Function ondblclick(ByVal pEvtObj As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.ondblclick
                RaiseEvent Document_OnDblClick(pEvtObj)
                Return True
            End Function

            Public Sub ondeactivate(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.ondeactivate
            End Sub

            Public Function ondragstart(ByVal pEvtObj As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.ondragstart
                Return True
            End Function

            Public Function onerrorupdate(ByVal pEvtObj As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onerrorupdate
                Return True
            End Function

            Public Sub onfocusin(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onfocusin
            End Sub

            Public Sub onfocusout(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onfocusout
            End Sub

            Public Function onhelp(ByVal pEvtObj As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onhelp
                Return True
            End Function

            Public Sub onkeydown(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onkeydown
                RaiseEvent Document_OnKeyDown(pEvtObj)
            End Sub

            Public Function onkeypress(ByVal pEvtObj As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onkeypress
                Return True
            End Function

            Public Sub onkeyup(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onkeyup
            End Sub

            Public Sub onmousedown(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onmousedown
            End Sub

            Public Sub onmousemove(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onmousemove
            End Sub

            Public Sub onmouseout(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onmouseout
            End Sub

            Public Sub onmouseover(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onmouseover
            End Sub

            Public Sub onmouseup(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onmouseup
            End Sub

            Public Function onmousewheel(ByVal pEvtObj As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onmousewheel
                Return True
            End Function

            Public Sub onpropertychange(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onpropertychange

            End Sub

            Public Sub onreadystatechange(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onreadystatechange
            End Sub

            Public Sub onrowenter(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onrowenter
            End Sub

            Public Function onrowexit(ByVal pEvtObj As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onrowexit
                Return True
            End Function

            Public Sub onrowsdelete(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onrowsdelete
                RaiseEvent Document_OnRowsDelete(pEvtObj)
            End Sub

            Public Sub onrowsinserted(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onrowsinserted
                RaiseEvent Document_OnRowsInserted(pEvtObj)
            End Sub

            Public Sub onselectionchange(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onselectionchange

                RaiseEvent Document_OnSelectionChange(pEvtObj)
            End Sub

            Public Function onselectstart(ByVal pEvtObj As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onselectstart
                Return True
            End Function

            Public Function onstop(ByVal pEvtObj As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onstop
                Return True
            End Function
        End Class

        Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
            Try
                ' designMode "on" makes the whole loaded page editable, and it is set on each
                ' completed document because each load brings a new document object.
                Dim doc As mshtml.HTMLDocument = WebBrowser1.ActiveXInstance.Document
                doc.designMode = "on"
                ' The event sink is connected to each completed document, after leaving the
                ' previous one. cookie keeps the Advise token, and -1 means not connected.
                UnadviseDocumentEvents()
                If _ieHTMLDocumentEvents Is Nothing Then
                    _ieHTMLDocumentEvents = New IEHTMLDocumentEvents()
                End If
                ' The assignment asks the COM document for IConnectionPointContainer through
                ' interop.
                Dim cpc As System.Runtime.InteropServices.ComTypes.IConnectionPointContainer = doc
                ' The interop interface's GUID is the IID of the dispinterface that MSHTML looks
                ' up for the connection point.
                Dim eventGuid As Guid = GetType(mshtml.HTMLDocumentEvents2).GUID
                Dim cp As System.Runtime.InteropServices.ComTypes.IConnectionPoint = Nothing
                cpc.FindConnectionPoint(eventGuid, cp)
                ' Advise registers the sink with the document and writes the token into cookie,
                ' which UnadviseDocumentEvents later needs.
                cp.Advise(_ieHTMLDocumentEvents, cookie)
                icp = cp
                ' The body style is applied to the newly loaded document.
                RefreshBodyStyle(Me.BodyStyle)
                ' Raised only after the sink is attached and the style applied; a failure at any
                ' step jumps to the message box and skips this event.
                RaiseEvent AfterEditorInitialized(Me)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try

        End Sub

        ''' <summary>
        ''' Detaches the sink when one is attached; Unadvise errors are swallowed, for example when
        ''' the document has already gone away. The fields are reset in either case, so a second
        ''' call does nothing.
        ''' </summary>
        Private Sub UnadviseDocumentEvents()
            If (Not icp Is Nothing) AndAlso cookie <> -1 Then
                Try
                    icp.Unadvise(cookie)
                Catch
                End Try
            End If
            cookie = -1
            icp = Nothing
        End Sub

        ''' <summary>
        ''' Detaching on dispose stops the document from calling into a disposed control.
        ''' </summary>
        Private Sub TextEditor_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
            UnadviseDocumentEvents()
        End Sub

        Public Property DocumentText() As String Implements IHTMLEditor.DocumentText
            Get
                Return WebBrowser1.DocumentText
            End Get
            Set(ByVal value As String)
                ' The new text loads after this setter returns, so the style applied here reaches
                ' the current document, and DocumentCompleted applies it again to the new one.
                WebBrowser1.DocumentText = value
                RefreshBodyStyle(Me.BodyStyle)
            End Set
        End Property

        Private Sub WebBrowser1_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles WebBrowser1.Navigated
            RaiseEvent Navigated(Me)
        End Sub

        Public Property Commands() As CommandCollection Implements IEditorView.Commands, IHTMLEditor.Commands
            Get
                ' The default collection is built on first access and bound to WebBrowser1;
                ' assigning Nothing makes the next read build a fresh one.
                If _commands Is Nothing Then
                    Dim fact As CommandFactory = New CommandFactory(WebBrowser1)
                    _commands = fact.CreateDefaultCollection()
                End If
                Return _commands
            End Get
            Set(ByVal value As CommandCollection)
                _commands = value
            End Set
        End Property

        Public Overloads Property IsDirty() As Boolean Implements IEditorView.IsDirty, IHTMLEditor.IsDirty
            Get
                ' Reading has side effects: a "dirty" Tag or a body that differs from the snapshot
                ' latches _isDirty to True, and it stays True until the setter clears it.
                If (Not (WebBrowser1.Tag) Is Nothing) AndAlso (WebBrowser1.Tag = "dirty") Then
                    _isDirty = True
                Else
                    If (_isDirty = False) AndAlso (Me.IsDirtyKludge) Then _isDirty = True
                End If
                Return _isDirty
            End Get
            Set(ByVal value As Boolean)
                ' The old value comes from the getter before assignment, so a latched change
                ' counts as the old state; IsDirtyChanged fires only when the new value differs
                ' from it.
                Dim b As Boolean = Not value = Me.IsDirty
                _isDirty = value

                ' Clearing drops the Tag marker but keeps the snapshot, so a later read reports
                ' True again if the body still differs from it.
                If _isDirty = False Then
                    WebBrowser1.Tag = Nothing
                End If

                If b Then RaiseEvent IsDirtyChanged(Me, New EventArgs)
            End Set
        End Property

        ''' <summary>
        ''' True only when a document, a body and a snapshot all exist and the current body markup
        ''' differs from the snapshot; any exception while reading the DOM counts as not dirty.
        ''' </summary>
        Private Function IsDirtyKludge() As Boolean
            Dim rv As Boolean = False
            Try
                If (Not WebBrowser1.Document Is Nothing) AndAlso (Not WebBrowser1.Document.Body Is Nothing) _
                AndAlso (Not _cachedBodyInnerHTML Is Nothing) Then
                    If _cachedBodyInnerHTML <> Me.BodyInnerHTML Then
                        rv = True
                    End If
                End If
            Catch
            End Try
            Return rv
        End Function
        Private Sub TextEditor_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick

        End Sub

        Private Sub WebBrowserEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        End Sub

        ''' <summary>
        ''' The menu item's Tag is used as the command key; an unknown key or a failing command is
        ''' swallowed, so the click does nothing.
        ''' </summary>
        Private Sub ContextMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Dim item As ToolStripItem = sender
            Try
                Commands(item.Tag).Execute()
            Catch

            End Try
        End Sub

        Public Property BodyInnerHTML() As String Implements IHTMLEditor.BodyInnerHTML
            Get
                ' Once the document has a body, the live body markup is returned; before that, the
                ' raw DocumentText is the only content available.
                If (Not WebBrowser1.Document Is Nothing) AndAlso (Not WebBrowser1.Document.Body Is Nothing) Then
                    Return WebBrowser1.Document.Body.InnerHtml
                Else
                    Return WebBrowser1.DocumentText
                End If
            End Get
            Set(ByVal value As String)
                If (Not WebBrowser1.Document Is Nothing) AndAlso (Not WebBrowser1.Document.Body Is Nothing) Then
                    ' The selection is cleared before the body is replaced.
                    Me.Commands("unselect").Execute()
                    ' Empty content becomes the default paragraph's tag, so the body starts with a
                    ' paragraph in that format rather than with nothing.
                    If value = "" AndAlso Not Me.DefaultParagraphFormat Is Nothing Then
                        value = Me.DefaultParagraphFormat.CreateHTMLTag
                    End If
                    WebBrowser1.Document.Body.InnerHtml = value
                    Try
                        ' Scrolling can fail while the window is not ready; that only leaves the
                        ' scroll position as it was.
                        WebBrowser1.Document.Window.ScrollTo(0, 0)
                    Catch
                    End Try
                    ' Listeners get Navigated both after a real navigation and after the body is
                    ' replaced here.
                    RaiseEvent Navigated(Me)

                    Try
                        ' The snapshot is read back from the DOM rather than copied from value, so
                        ' it matches the browser's own serialization that the getter returns in
                        ' later comparisons.
                        _cachedBodyInnerHTML = WebBrowser1.Document.Body.InnerHtml
                    Catch
                        _cachedBodyInnerHTML = Nothing
                    End Try
                End If
                ' Runs even when there is no body, so the Tag marker is cleared and
                ' SelectionChange raised whether or not any content was loaded.
                WebBrowser1.Tag = Nothing

                RaiseEvent SelectionChange(Me)
            End Set
        End Property

        Private Sub WebBrowser1_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles WebBrowser1.Navigating

        End Sub

        Private Sub _ieHTMLDocumentEvents_Document_OnCellChange(ByVal pEvtObj As mshtml.IHTMLEventObj) Handles _ieHTMLDocumentEvents.Document_OnCellChange
            Me.IsDirty = True
        End Sub

        Private Sub _ieHTMLDocumentEvents_Document_OnDblClick(ByVal pEvtObj As mshtml.IHTMLEventObj) Handles _ieHTMLDocumentEvents.Document_OnDblClick

        End Sub

        ''' <summary>
        ''' Builds a text range from the document's current selection through the MSHTML
        ''' IHTMLDocument2 interface and returns it as Object.
        ''' </summary>
        Private Function GetSelectedRange() As Object
            Dim doc2 As mshtml.IHTMLDocument2, doc As System.Windows.Forms.HtmlDocument = WebBrowser.Document
            doc2 = WebBrowser.Document.DomDocument
            Dim r As mshtml.IHTMLTxtRange = doc2.selection.createRange()
            Return r
        End Function

        Private Sub _ieHTMLDocumentEvents_Document_OnKeyDown(ByVal pEvtObj As mshtml.IHTMLEventObj) Handles _ieHTMLDocumentEvents.Document_OnKeyDown
            ' Keys pressed with Alt or Ctrl are not counted as edits here.
            If ((Not pEvtObj.altKey) AndAlso Not (pEvtObj.ctrlKey)) Then
                Select Case pEvtObj.keyCode
                    Case System.Windows.Forms.Keys.F1 To System.Windows.Forms.Keys.F12
                        ' Function keys don't change the document
                    Case Else
                        Me.IsDirty = True
                        ' SelectionChange is raised only when the marker is first set, so
                        ' listeners hear once per run of typing rather than on every key.
                        If WebBrowser.Tag Is Nothing Then
                            WebBrowser1.Tag = "dirty"
                            RaiseEvent SelectionChange(Me)
                        End If
                End Select

            End If
        End Sub

        Private Sub _ieHTMLDocumentEvents_Document_OnRowsDelete(ByVal pEvtObj As mshtml.IHTMLEventObj) Handles _ieHTMLDocumentEvents.Document_OnRowsDelete
            Me.IsDirty = True
        End Sub

        Private Sub _ieHTMLDocumentEvents_Document_OnRowsInserted(ByVal pEvtObj As mshtml.IHTMLEventObj) Handles _ieHTMLDocumentEvents.Document_OnRowsInserted
            Me.IsDirty = True
        End Sub

        Private Sub _ieHTMLDocumentEvents_Document_OnSelectionChange(ByVal pEvtObj As mshtml.IHTMLEventObj) Handles _ieHTMLDocumentEvents.Document_OnSelectionChange
            Try
                ' Selection changes also check for edits being undone: when the marker is set and
                ' the body again equals the snapshot, the marker is cleared.
                If (Not WebBrowser1.Tag Is Nothing) AndAlso (Not _cachedBodyInnerHTML Is Nothing) AndAlso Not Me.BodyInnerHTML Is Nothing Then

                    If _cachedBodyInnerHTML = Me.BodyInnerHTML Then
                        WebBrowser1.Tag = Nothing
                    End If
                End If
            Catch
            End Try
            ' Raised after every selection change, including when the check above throws.
            RaiseEvent SelectionChange(Me)
        End Sub

        Public Overridable Sub NavigationHandler(ByVal Sender As System.Object, ByVal e As NavigationEventArgs) Implements IEditorView.NavigationHandler


        End Sub

        ''' <summary>
        ''' Only raises NotifySave; subscribers do the saving.
        ''' </summary>
        Public Sub Save() Implements IEditorView.Save
            RaiseEvent NotifySave(Me, New System.EventArgs)
        End Sub


        Public Sub New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' One menu is shared by the control, the browser and the WithEvents field, so right-clicks
        ''' in the page show it and its Opening handler runs.
        ''' </summary>
        Public Overrides Property ContextMenuStrip() As ContextMenuStrip Implements IHTMLEditor.ContextMenuStrip
            Get
                Return MyBase.ContextMenuStrip
            End Get
            Set(ByVal value As ContextMenuStrip)
                MyBase.ContextMenuStrip = value
                WebBrowser1.ContextMenuStrip = value
                _contextMenuStrip = value

            End Set
        End Property

        ''' <summary>
        ''' Passes observer navigation on as this control's Navigate event.
        ''' </summary>
        Public Sub OnNavigate(ByVal sender As Object, ByVal e As NavigationEventArgs) Implements IObserver.OnNavigate
            RaiseEvent Navigate(sender, e)
        End Sub

        Private Sub _contextMenuStrip_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles _contextMenuStrip.Opening
            Try
                ' Item states are refreshed each time the menu opens, from the Enabled state of
                ' the command named by each item's Tag.
                For Each item As ToolStripItem In _contextMenuStrip.Items
                    If Not item.Tag Is Nothing Then
                        If Commands.Contains(CStr(item.Tag)) Then
                            Select Case item.Tag
                                ' Table items are hidden instead of greyed out when their command
                                ' is unavailable.
                                Case "insertTable", "editTable"
                                    item.Visible = Commands(item.Tag.ToString).Enabled()
                                Case Else
                                    item.Enabled = Commands(item.Tag.ToString).Enabled
                            End Select

                        End If
                    End If
                    ' Drop-down sub-items without a Tag naming a known command, such as
                    ' separators, are left as they are.
                    If TypeOf (item) Is ToolStripMenuItem Then
                        ' Drop-down items are checked one level deep; deeper menus are not
                        ' visited.
                        With CType(item, ToolStripMenuItem)
                            For Each i As ToolStripItem In .DropDownItems
                                If (Not i.Tag Is Nothing) AndAlso Commands.Contains(CStr(i.Tag)) Then
                                    i.Enabled = Commands(i.Tag.ToString).Enabled
                                End If
                            Next
                        End With

                    End If
                Next
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Maps a point size to a CSS font-size keyword after clamping it to 8 through 36. For
        ''' example, 5 clamps to 8 and gives "xx-small", 12 falls to Case Else and gives "small",
        ''' and 40 clamps to 36 and gives "xx-large".
        ''' </summary>
        Private Function HTMLGetFontSizeKeywordfromPT(ByVal nPtSize As Integer) As String
            If (nPtSize < 8) Then nPtSize = 8
            If (nPtSize > 36) Then nPtSize = 36

            Select Case (nPtSize)
                Case 8
                    Return "xx-small"
                Case 9 To 10
                    Return "x-small"
                Case 14 To 16
                    Return "medium"
                Case 17 To 20
                    Return "large"
                Case 21 To 30
                    Return "x-large"
                Case Is > 30
                    Return "xx-large"
                Case Else
                    'implies font.Size < 14 AND > 10
                    Return "small"
            End Select
        End Function

        ''' <summary>
        ''' Needs a style, a document and a body; if any is missing, nothing changes and
        ''' _bodyStyleInitialized keeps its old value. Styles are written inline on the body
        ''' element, so they apply to the whole document.
        ''' </summary>
        Private Sub RefreshBodyStyle(ByVal bodyStyle As StyleItem)
            If (Not bodyStyle Is Nothing) AndAlso Not WebBrowser1.Document Is Nothing AndAlso Not WebBrowser1.Document.Body Is Nothing Then
                Dim body As mshtml.HTMLBody = CType(WebBrowser1.Document.Body.DomElement, mshtml.HTMLBody)
                body.style.fontFamily = bodyStyle.Font.Name

                If bodyStyle.Font.Italic Then
                    body.style.fontStyle = "italic"
                Else
                    body.style.fontStyle = "normal"
                End If

                If bodyStyle.Font.Bold Then
                    body.style.fontWeight = "bold"
                Else
                    body.style.fontWeight = "normal"
                End If


                ' Alignment is matched by substring on the lowered value: any value containing
                ' "center" centres, otherwise one containing "right" aligns right, and anything
                ' else becomes left.
                If bodyStyle.Alignment.Value.ToLower.Contains("center") Then
                    body.style.textAlign = "center"
                ElseIf bodyStyle.Alignment.Value.ToLower.Contains("right") Then
                    body.style.textAlign = "right"
                Else
                    body.style.textAlign = "left"
                End If

                Dim size As String = Me.HTMLGetFontSizeKeywordfromPT(bodyStyle.Font.Size)
                body.style.fontSize = size

                Dim doc As mshtml.HTMLDocument = WebBrowser1.ActiveXInstance.Document
                ' A stylesheet is created when the document has none, so item(0) below always
                ' exists.
                If doc.styleSheets.length = 0 Then
                    doc.createStyleSheet("", -1)
                End If


                With doc.styleSheets
                    ' The paragraph rule replaces the whole text of the first stylesheet; other
                    ' rules in that sheet are discarded.
                    Dim ss As mshtml.IHTMLStyleSheet = .item(0)
                    If Not bodyStyle.Spacing Is Nothing Then
                        Dim text As String = bodyStyle.Spacing.SerializeToHTML

                        ' An empty serialization clears the sheet. If SerializeToHTML returns
                        ' "margin:0px", the sheet becomes "P {margin:0px}". A Nothing Spacing
                        ' leaves the sheet untouched.
                        If String.IsNullOrEmpty(text) Then
                            text = ""
                        Else
                            text = "P {" & text & "}"
                        End If
                        ss.cssText = text

                    End If
                End With
                _bodyStyleInitialized = True
            End If
        End Sub


        Public Property DefaultParagraphFormat() As ParagraphFormat Implements IHTMLEditor.DefaultParagraphFormat
            Get
                Return _defaultParagraphFormat
            End Get
            Set(ByVal value As ParagraphFormat)
                _defaultParagraphFormat = value
            End Set
        End Property

        ''' <summary>
        ''' Passes observer property changes on as this control's PropertyChanged event.
        ''' </summary>
        Public Sub OnPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements IObserver.OnPropertyChanged
            RaiseEvent PropertyChanged(sender, e)
        End Sub

        Public ReadOnly Property WebBrowser() As System.Windows.Forms.WebBrowser Implements IHTMLEditor.WebBrowser
            Get
                Return Me.WebBrowser1
            End Get
        End Property

        Public ReadOnly Property Document() As System.Windows.Forms.HtmlDocument Implements IHTMLEditor.Document
            Get
                Return Me.WebBrowser1.Document
            End Get
        End Property

        ''' <summary>
        ''' True once the document has a body, the same condition under which BodyInnerHTML and
        ''' RefreshBodyStyle change the document.
        ''' </summary>
        Public ReadOnly Property IsReady() As Boolean Implements IHTMLEditor.IsReady
            Get
                If Not Me.WebBrowser1.Document Is Nothing AndAlso Not Me.WebBrowser1.Document.Body Is Nothing Then
                    Return True
                End If

                Return False
            End Get
        End Property

        ''' <summary>
        ''' After each command, the Tag marker is settled: a "dirty" marker not yet recorded moves
        ''' into the dirty flag, and any other marker is cleared when the body again matches the
        ''' snapshot.
        ''' </summary>
        Private Sub _commands_AfterExecute(ByVal sender As Object, ByVal e As CommandEventArgs) Handles _commands.AfterExecute

            If Not WebBrowser1.Tag Is Nothing Then
                If WebBrowser1.Tag = "dirty" AndAlso Not _isDirty Then
                    WebBrowser1.Tag = Nothing
                    ' The marker is cleared before the setter runs, so the setter's getter read
                    ' does not latch the flag from the marker itself.
                    Me.IsDirty = True
                Else
                    If (Not WebBrowser1.Document Is Nothing) AndAlso (Not WebBrowser1.Document.Body Is Nothing) AndAlso Not _cachedBodyInnerHTML Is Nothing Then
                        If _cachedBodyInnerHTML = Me.BodyInnerHTML Then
                            WebBrowser1.Tag = Nothing
                        End If
                    End If
                End If


            End If

            ' Raised after every command so toolbars can refresh their state.
            RaiseEvent SelectionChange(Me)
        End Sub

        Public Property BodyStyle() As StyleItem Implements IHTMLEditor.BodyStyle
            Get
                Return _bodyStyle
            End Get
            Set(ByVal value As StyleItem)
                _bodyStyle = value
                ' The flag is reset before applying; with no document yet, nothing changes now and
                ' DocumentCompleted applies BodyStyle once the document loads.
                _bodyStyleInitialized = False
                RefreshBodyStyle(value)
            End Set
        End Property

    End Class

End Namespace
