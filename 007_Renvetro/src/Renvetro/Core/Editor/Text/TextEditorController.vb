' Controls an HTML editor view for a text topic. Setting Item loads the topic's HTML into the
' editor and clears the dirty flag. Save copies the editor's HTML and images back into the item
' only when the view is dirty. When the page finishes navigating, image sources are pointed at
' files written from the item's blobs and the topic body style is applied. Content model messages
' either reload the topic after option changes or run RemoveFormattingCommand over every topic;
' topic settings are read lazily and cached until the model or options change.
Imports Renvetro.Data
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Data.Sections
Imports Renvetro.Data.Command
Imports ValnoLix
Namespace Renvetro.Core.Editor.Text
<CLSCompliant(False)> _
Public Class TextEditorController
    Inherits Renvetro.Core.Editor.EditorController

    Private tempFiles() As String

    ''' <summary>
    ''' Held WithEvents so the Navigated handler fires; it is set only when the view implements
    ''' IHTMLEditor.
    ''' </summary>
    Private WithEvents _IHTMLEditor As IHTMLEditor
    ''' <summary>
    ''' WithEvents, so assigning a new item moves the AfterRefresh and PropertyChanged handlers to
    ''' it.
    ''' </summary>
    Private WithEvents _textItem As Fenbetix.TextItem
    Private _topicSettingsWrapper As Data.Fenbetix.TopicSettingsWrapper

    Private disposedValue As Boolean = False        ' To detect redundant calls

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal view As Renvetro.Editor.IEditorView)
        MyBase.New(view)
        If TypeOf (view) Is IHTMLEditor Then
            _IHTMLEditor = view
        End If

    End Sub

    ''' <summary>
    ''' Saves the IMG elements into the item's blob collection first. It then stores the body HTML
    ''' with the blob directory's temp paths removed from image sources, so the stored text does not
    ''' carry those paths. Does nothing without an item.
    ''' </summary>
    Private Sub ApplyEditorChangesToTextItemObject()
        If Item Is Nothing Then
            Return
        End If
        With CType(Item, Renvetro.Data.Fenbetix.TextItem)
            If .Blobs Is Nothing Then
                .Blobs = New Data.BlobItemCollection
            End If
            Dim imageElements As System.Windows.Forms.HtmlElementCollection = HTMLEditor.Document.GetElementsByTagName("IMG")
            ValnoLix.Windows.Forms.HTMLHelper.SaveImagesToBlobItemCollection(imageElements, .Blobs)

            .Text = ValnoLix.Windows.Forms.HTMLHelper.StripImgSRCTempPath(HTMLEditor.BodyInnerHTML, .Blobs.WriteFilesDirectory)
        End With
    End Sub

    Public Overrides Property Item() As Data.IDataItem
        Get
            Return MyBase.Item
        End Get
        Set(ByVal Value As Data.IDataItem)
            ' The value must be a TextItem, since it is assigned to the typed _textItem field and
            ' its Text is loaded; reassigning the same item (Item = Item) is how other members
            ' reload the editor.
            MyBase.Item = Value
            _textItem = Value
            HTMLEditor.BodyInnerHTML = _textItem.Text

            ' Failures handing the item to the raw HTML command are ignored so loading still
            ' completes.
            Try
                If Commands.Contains("rawHTMLEditor") Then
                    With CType(Commands.Item("rawHTMLEditor"), ValnoLix.HTMLSource.RawHTMLCommand)
                        .Item = _textItem
                    End With
                End If
            Catch ex As Exception
            End Try
            ' Loading content is not an edit, so the dirty flag is cleared last; Save then skips
            ' writing back until the user changes something.
            EditorView.IsDirty = False
        End Set
    End Property

    <CLSCompliant(False)> _
    Public Overrides Property Commands() As Views.CommandCollection
        Get
            ' Both commands are added on first read, checked by key, and reused after that, so
            ' every caller of Commands sees them; the raw HTML command's MakeDirty and Save events
            ' feed back into this controller.
            Dim cc As Views.CommandCollection = MyBase.Commands
            If cc.Contains("rawHTMLEditor") = False Then
                Dim c As New ValnoLix.HTMLSource.RawHTMLCommand("rawHTMLEditor")
                AddHandler c.MakeDirty, AddressOf NotifyMakeDirty
                AddHandler c.Save, AddressOf NotifySave
                cc.Add(c)
            End If

            If cc.Contains("removeFormatting") = False Then
                Dim c As New Renvetro.Core.Editor.Text.RemoveFormattingCommand("removeFormatting")
                cc.Add(c)
            End If

            Return cc
        End Get
        Set(ByVal Value As Renvetro.Views.CommandCollection)
            MyBase.Commands = Value
        End Set
    End Property

    Public ReadOnly Property HTMLEditor() As ValnoLix.IHTMLEditor
        Get
            ' Returns the view itself, cast to the HTML editor interface.
            Return EditorView
        End Get
    End Property

    ''' <summary>
    ''' Runs after the editor loads a document. Blob images are written to files and each IMG src is
    ''' rewritten from that name-to-path map so the images display.
    ''' </summary>
    Private Sub _IHTMLEditor_Navigated(ByVal sender As Object) Handles _IHTMLEditor.Navigated
        If Item Is Nothing Then
            Return
        End If

        With CType(Item, Renvetro.Data.Fenbetix.TextItem)
            If .Blobs IsNot Nothing AndAlso .Blobs.Count > 0 Then


                Dim imageFiles As Dictionary(Of String, String) = .Blobs.WriteFiles
                Dim imageElements As System.Windows.Forms.HtmlElementCollection = HTMLEditor.Document.GetElementsByTagName("IMG")
                ValnoLix.Windows.Forms.HTMLHelper.UpdateImagesSrcAttribute(imageElements, imageFiles)
            End If
        End With

        'Assign the style defined in Topics settings page
        If TopicSettingsWrapper IsNot Nothing Then
            ' Reading TopicSettingsWrapper also builds it on first use and sets the editor's
            ' default paragraph format; body style failures are ignored.
            Try
                HTMLEditor.BodyStyle = TopicSettingsWrapper.DefaultDocumentStyle
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' After the item refreshes, its text is reloaded into the editor.
    ''' </summary>
    Private Sub _textItem_AfterRefresh(ByVal sender As Object) Handles _textItem.AfterRefresh
        HTMLEditor.BodyInnerHTML = _textItem.Text
    End Sub

    Public Overrides Sub Save()
        If _textItem IsNot Nothing Then
            ' Only a dirty view is written back, so a reload followed by Save leaves the item
            ' untouched; the raw HTML command is pointed at the item in either case.
            If EditorView.IsDirty Then
                ApplyEditorChangesToTextItemObject()
                MyBase.Save()
            End If
            If Commands.Contains("rawHTMLEditor") Then
                With CType(Commands.Item("rawHTMLEditor"), ValnoLix.HTMLSource.RawHTMLCommand)
                    .Item = _textItem
                End With
            End If
        End If
    End Sub


    Private Sub _textItem_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _textItem.PropertyChanged
        ' Only Text changes reach the editor, and only when the HTML differs, so writing back the
        ' editor's own HTML does not reload it.
        If e.PropertyName = "Text" Then
            Try
                If HTMLEditor.BodyInnerHTML <> _textItem.Text Then
                    HTMLEditor.BodyInnerHTML = _textItem.Text
                End If
            Catch
                '--- For now, this exception will be swallowed.    
            End Try
        End If
    End Sub


    '---Returns Nothing if ContentModel has no 
    '---TopicSettings section.
    Public Property TopicSettingsWrapper() As Data.Fenbetix.TopicSettingsWrapper
        Get
            ' Built on first read from the 'TopicSettings' group and cached. It stays Nothing
            ' while there is no model or group, so later reads retry. Building it also pushes the
            ' matching default paragraph format to the editor.
            If _topicSettingsWrapper Is Nothing Then
                If ContentModel IsNot Nothing AndAlso ContentModel.Data.SettingGroups.Contains("TopicSettings") Then
                    Dim topicSettings As ISettingItemCollection = ContentModel.Data.SettingGroups.Item("TopicSettings")
                    _topicSettingsWrapper = New Renvetro.Data.Fenbetix.TopicSettingsWrapper(topicSettings)
                    If HTMLEditor IsNot Nothing Then
                        HTMLEditor.DefaultParagraphFormat = RemoveFormattingCommand.GetParagraphFormat(_topicSettingsWrapper)
                    End If
                End If
            End If
            Return _topicSettingsWrapper
        End Get
        Set(ByVal value As Data.Fenbetix.TopicSettingsWrapper)
            _topicSettingsWrapper = value
        End Set
    End Property

    Friend Overrides Sub ContentModel_Update(ByVal sender As Object, ByVal e As Data.NotifyObserverEventArgs)
        Try
            ' 'TopicOptions' drops the cached settings and reloads the current item so the new
            ' options take effect. The two removal messages also drop the cache and pass the
            ' message itself on as the command's instruction. Errors from either path are ignored.
            Select Case e.Message
                Case "TopicOptions"
                    TopicSettingsWrapper = Nothing
                    If Item IsNot Nothing Then
                        Item = Item
                    End If
                Case "RemoveParagraphFormatting", "RemoveFontFormatting"
                    TopicSettingsWrapper = Nothing
                    RemoveFormatting(e.Message)
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Saves the open topic first so its edits are included. For each topic in the 'Topics' group
    ''' it then reports progress, runs the command and saves the topic even if the command threw,
    ''' and finally reloads the current item to show the changed text. With 4 topics, progress is
    ''' reported for 1 of 4 through 4 of 4. An entry that is not a TextItem throws outside the inner
    ''' Try and ends the run through the outer Catch.
    ''' </summary>
    Private Sub RemoveFormatting(ByVal removeFormattingInstruction As String)
        Try
            If ContentModel IsNot Nothing Then
                Save()

                Dim removeFormattingCommand As RemoveFormattingCommand = CType(Commands.Item("removeFormatting"), RemoveFormattingCommand)
                Dim topicCol As IDataItemCollection = ContentModel.Data.DataGroups.Item("Topics")

                Dim total As Integer = topicCol.Count
                Dim current As Integer = 0

                Dim args() As Object
                For Each dataItem As IDataItem In topicCol
                    current += 1
                    OnProgressChanged(Me, New System.ComponentModel.ProgressChangedEventArgs(GetProgress(current, total), "Applying settings to all topics..."))

                    '-- Strip formatting block.
                    args = New Object() {CType(dataItem, Renvetro.Data.Fenbetix.TextItem), removeFormattingInstruction}

                    Try
                        removeFormattingCommand.Execute(args)
                    Catch
                        'Continue processing the rest of the topics even if an exception occurs
                    End Try

                    CType(dataItem, Renvetro.Fact.IEditableFact).Save()
                Next
                Item = Item
            End If
        Catch ex As Exception
            Return
        End Try
    End Sub

    Public Overrides Property ContentModel() As Data.ContentModel
        Get
            Return MyBase.ContentModel
        End Get
        Set(ByVal Value As Data.ContentModel)
            MyBase.ContentModel = Value
            ' Settings are cached per model, so a new model clears them and they are rebuilt on
            ' the next read.
            TopicSettingsWrapper = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Pumps Windows messages until the HTML editor reports ready, so the item is loaded only into
    ''' a ready editor, then clears the dirty flag and reloads the item.
    ''' </summary>
    Friend Overrides Sub NotifyAfterEditorInitialized(ByVal sender As Object)
        If Item IsNot Nothing Then
            If _IHTMLEditor IsNot Nothing Then
                Do While Not _IHTMLEditor.IsReady
                    System.Windows.Forms.Application.DoEvents()
                Loop
            End If

            EditorView.IsDirty = False

            Item = Item

        End If
    End Sub

    Public Overrides Property EditorView() As Renvetro.Editor.IEditorView
        Get
            Return MyBase.EditorView
        End Get
        Set(ByVal value As Renvetro.Editor.IEditorView)
            ' Capturing the HTML editor here keeps the Navigated handler attached to the current
            ' view.
            MyBase.EditorView = value
            If TypeOf (value) Is IHTMLEditor Then
                _IHTMLEditor = value
            End If
        End Set
    End Property


    ' IDisposable
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The flag makes repeated Dispose calls remove the SelectionChange handler only once; the
        ' base Dispose runs on every call.
        If Not Me.disposedValue Then
            If Not EditorView Is Nothing Then
                RemoveHandler EditorView.SelectionChange, AddressOf Me.NotifySelectionChange
            End If
        End If
        Me.disposedValue = True
        MyBase.Dispose(disposing)
    End Sub


End Class
End Namespace
