Imports System.ComponentModel
Imports Renvetro.Core
Imports Renvetro.Core.Windows
Imports Renvetro.Data
Imports Renvetro.Events
Imports Renvetro.Views
Imports Renvetro.Wizard
Imports Renvetro.Outline

Partial Public Class Desktop

#Region "IDesktop"

    Private Property IDesktop_Icon As Icon Implements IDesktop.Icon
        Get
            Return MyBase.Icon
        End Get
        Set(ByVal value As Icon)
            MyBase.Icon = value
        End Set
    End Property

    Private Sub IDesktop_Show() Implements IDesktop.Show
        MyBase.Show()
    End Sub

    Private Sub IDesktop_Close() Implements IDesktop.Close
        MyBase.Close()
    End Sub

    ''' <summary>
    ''' Setting the context builds the desktop's commands and, when the context already holds a
    ''' document, loads it; later documents load as the context changes its current document.
    ''' </summary>
    Public Property DocumentContext As Document.DocumentContext Implements IDesktop.DocumentContext
        Get
            Return _DocumentContext
        End Get
        Set(ByVal value As Document.DocumentContext)
            _DocumentContext = value
            SetupCommands()
            If _DocumentContext IsNot Nothing AndAlso _DocumentContext.CurrentDocument IsNot Nothing Then
                LoadDocument()
            End If
        End Set
    End Property

    Public Property Commands As CommandCollection Implements IDesktop.Commands, IView.Commands
        Get
            Return _Commands
        End Get
        Set(ByVal value As CommandCollection)
            _Commands = value
        End Set
    End Property

    Private _CurrentComponent As IView

    ''' <summary>
    ''' The component the Edit menu works on: one set here, else the outline holding the focus,
    ''' else the editor of the page shown, else the current view when it is an IView, else the
    ''' document outline.
    ''' </summary>
    Public Property CurrentComponent As IView Implements IDesktop.CurrentComponent
        Get
            If _CurrentComponent IsNot Nothing Then Return _CurrentComponent
            If DocumentOutline.ContainsFocus OrElse AllItems.ContainsFocus Then Return GetActiveOutline()
            If GetPage() IsNot Nothing Then Return GetPage().Editor
            If TypeOf _CurrentView Is IView Then Return CType(_CurrentView, IView)
            Return DocumentOutline
        End Get
        Set(ByVal value As IView)
            _CurrentComponent = value
        End Set
    End Property

    ''' <summary>
    ''' The All Items outline when it holds the focus, otherwise the document outline.
    ''' </summary>
    Private Function GetActiveOutline() As OutlineBase
        If AllItems.ContainsFocus AndAlso AllItems.ActiveOutline IsNot Nothing Then
            Return AllItems.ActiveOutline
        End If
        Return DocumentOutline
    End Function

#End Region

#Region "Commands"

    ''' <summary>
    ''' The desktop's own commands, each run through the application or the current view.
    ''' </summary>
    Private Sub SetupCommands()
        _Commands = New CommandCollection
        FindCommand = New Renvetro.FindAndReplace.FindCommand
        FindCommand.ID = CommandId_Find
        ReplaceCommand = New Renvetro.FindAndReplace.FindAndReplaceCommand(CommandId_Replace, Nothing)
        SpellcheckCommand = New Renvetro.Spellcheck.RS.SpellcheckCommand(CommandId_Spellcheck)
        With _Commands
            .Add(New SaveViewCommandDecorator(New CommandDelegator(CommandId_SecurePlan, AddressOf Application.SecurePlan), Me))
            .Add(New SaveViewCommandDecorator(New CommandDelegator(CommandId_Export, AddressOf Application.Export), Me))
            .Add(New SaveViewCommandDecorator(New CommandDelegator(CommandId_Import, AddressOf Application.Import), Me))
            .Add(New SaveViewCommandDecorator(New CommandDelegator(CommandId_Backup, AddressOf Application.Backup), Me))
            .Add(New CommandDelegator(CommandId_Restore, AddressOf Application.Restore))
            .Add(New SaveViewCommandDecorator(New CommandDelegator(CommandId_Review, AddressOf Application.Review), Me))
            .Add(New SaveViewCommandDecorator(New CommandDelegator(CommandId_Print, AddressOf Application.Print), Me))
            .Add(New SaveViewCommandDecorator(New CommandDelegator(CommandId_PrintPreview, AddressOf Application.PrintPreview), Me))
            .Add(New CommandDelegator(CommandId_Notes, AddressOf AllItems.Everything.CanDoNotes, AddressOf AllItems.Everything.DoNotes))
            .Add(New SaveViewCommandDecorator(FindCommand, Me))
            .Add(New SaveViewCommandDecorator(ReplaceCommand, Me))
            ' The current view's own spellcheck goes first; the desktop's walks the whole plan.
            .Add(New PriorityCommandDecorator(New CurrentViewCommand(CommandId_Spellcheck, Me), SpellcheckCommand))
            .Add(New CurrentViewCommand(CommandId_Thesaurus, Me))
        End With
    End Sub

    Const CommandId_Settings As String = "settings"

    ''' <summary>
    ''' Commands that work on one document: the print options and those of the product's command
    ''' factories, each keyed by its data group: an item's properties and its group's settings
    ''' run the command of the item's group. Those of the previous document are replaced.
    ''' </summary>
    Private Sub SetupDocumentCommands(ByVal Document As Renvetro.Document.IDocument)
        If _Commands.Contains(CommandId_PrintOptions) Then _Commands.Remove(CommandId_PrintOptions)
        _Commands.Add(New Renvetro.Data.Sections.Windows.Forms.SectionsCommand(CommandId_PrintOptions, Document.ContentModel))
        Dim ItemCommands() As DataTypeSpecificCommandDecorator = {New DataTypeSpecificCommandDecorator(CommandId_Properties), New DataTypeSpecificCommandDecorator(CommandId_Settings)}
        For Each Factory As KeyValuePair(Of String, ICommandFactory) In Application.Product.CommandFactories
            Dim GroupCommands As CommandCollection = Factory.Value.CreateCommands(_Commands, Document)
            For Each ItemCommand As DataTypeSpecificCommandDecorator In ItemCommands
                If GroupCommands.Contains(ItemCommand.ID) Then ItemCommand.Commands(Factory.Key) = GroupCommands(ItemCommand.ID)
            Next
        Next
        For Each ItemCommand As DataTypeSpecificCommandDecorator In ItemCommands
            If _Commands.Contains(ItemCommand.ID) Then _Commands.Remove(ItemCommand.ID)
            _Commands.Add(ItemCommand)
        Next
    End Sub

    ''' <summary>
    ''' An outline's Properties and Notes work on the plan item of the node they name. Properties
    ''' saves the page shown first and takes the item as the plan now holds it, not the node's copy.
    ''' </summary>
    Private Sub Outline_Properties(ByVal sender As Object, ByVal e As ItemActionEventArgs) Handles DocumentOutline.Properties
        Save_CurrentView()
        _Commands(CommandId_Properties).Execute(FindDataItem(e.Node.LongID))
    End Sub

    Private Sub Outline_Notes(ByVal sender As Object, ByVal e As ItemActionEventArgs) Handles DocumentOutline.Notes
        Dim Notes As New Renvetro.Data.Windows.Forms.NotesCommand(CommandId_Notes)
        Notes.Execute(e.Node.GetDataItem())
    End Sub

#End Region

#Region "Document"

    Private Sub _DocumentContext_CurrentDocumentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _DocumentContext.CurrentDocumentChanged
        LoadDocument()
    End Sub

    ''' <summary>
    ''' The page shown leaves, keeping its edits, while its plan is still open; the next page
    ''' shown has no page to unload.
    ''' </summary>
    Private Sub _DocumentContext_OnClose(ByVal sender As Object, ByVal e As EventArgs) Handles _DocumentContext.OnClose
        If GetPage() IsNot Nothing Then GetPage().UnLoad()
        _CurrentView = Nothing
    End Sub

    Private Sub _DocumentContext_AfterCreate(ByVal sender As Object, ByVal e As EventArgs) Handles _DocumentContext.AfterCreate
        WizardController.GoNext()
    End Sub

    Private Sub _DocumentContext_FilenameChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _DocumentContext.FilenameChanged
        ' A new document's name changes before it becomes current; loading it sets the title then.
        If _DocumentContext.CurrentDocument IsNot Nothing Then UpdateTitle()
    End Sub

    Private Sub UpdateTitle()
        Me.Text = Application.GetDocumentTitle() & " - " & Application.Product.Properties.ProductName
    End Sub

    ''' <summary>
    ''' Shows the context's current document in the outlines and the task wizard.
    ''' </summary>
    Private Sub LoadDocument()
        Dim Document As Renvetro.Document.IDocument = _DocumentContext.CurrentDocument
        CleanupCurrentItem()
        NavigationController.CurrentId = Nothing
        If DocumentType IsNot Nothing Then
            RemoveHandler DocumentType.PropertyChanged, AddressOf DocumentType_PropertyChanged
            DocumentType = Nothing
        End If
        If Document Is Nothing Then Return

        UpdateTitle()
        DocumentOutline.Document = Document
        AllItems.Document = Document
        ' The lists of each type are made anew for each document and navigate as All Items does.
        For Each Outline As OutlineBase In AllItems.Outlines
            If Outline IsNot AllItems.Everything Then NavigationController.Remove(Outline)
        Next
        AllItems.Init(Application.Product.GetDefaultRelationships(Document.ContentModel))
        For Each Outline As OutlineBase In AllItems.Outlines
            If Outline IsNot AllItems.Everything Then NavigationController.Add(Outline)
            RemoveHandler Outline.Properties, AddressOf Outline_Properties
            AddHandler Outline.Properties, AddressOf Outline_Properties
            RemoveHandler Outline.Notes, AddressOf Outline_Notes
            AddHandler Outline.Notes, AddressOf Outline_Notes
        Next
        SetupDocumentCommands(Document)
        ' Each fact of the plan is looked up once, so a setting step and the page that edits its
        ' setting share it: what the page writes is what the step keeps.
        Document.ContentModel.ExpertModel.FactGroups.UseFactCache = True

        With Document.ContentModel.Data.SettingGroups
            If .Contains("PlanSettings") AndAlso .Item("PlanSettings").Contains("DocumentType") Then
                DocumentType = .Item("PlanSettings").Item("DocumentType")
            End If
        End With
        If DocumentType IsNot Nothing Then
            AddHandler DocumentType.PropertyChanged, AddressOf DocumentType_PropertyChanged
        End If
        LoadTaskWizard()
    End Sub

    ''' <summary>
    ''' The product's tasks, shown in the task pane and walked by Back and Next.
    ''' </summary>
    Private Sub LoadTaskWizard()
        Dim Steps As IWizardSteps = Application.Product.GetTaskWizardItems()
        WizardController.Steps = Steps
        TaskWizard.OutlineItems = Steps
    End Sub

    ''' <summary>
    ''' Another type of document has other tasks.
    ''' </summary>
    Private Sub DocumentType_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        LoadTaskWizard()
    End Sub

#End Region

#Region "Pages and items"

    ''' <summary>
    ''' The page shown, when the current view is one.
    ''' </summary>
    Private Function GetPage() As IPage
        Return TryCast(_CurrentView, IPage)
    End Function

    ''' <summary>
    ''' The view for a key the task wizard doesn't hold. An outline or a node passes itself, not a
    ''' view, so such a key, like one without a view or with a view's name, gets the product's view;
    ''' a key the product has none for cancels the navigation and the page shown stays.
    ''' </summary>
    Private Function ResolveView(ByVal e As NavigationEventArgs) As Boolean
        If TypeOf e.View Is OutlineBase OrElse TypeOf e.View Is IOutlineNode Then e.View = Nothing
        If Not TypeOf e.View Is Control Then
            Try
                Application.Navigating(Me, e)
            Catch ex As ViewNotFoundException
                e.Cancel = True
                Return False
            End Try
        End If
        Return True
    End Function

    ''' <summary>
    ''' A view is about to be shown: the page leaving unloads and its menu items go, the new one
    ''' is told its desktop.
    ''' </summary>
    Private Sub WizardView_Navigating(ByVal Sender As Object, ByVal e As NavigationEventArgs) Handles WizardView.Navigating
        ' A view given by name, or none, is the product's view for the key.
        If e.View Is Nothing OrElse TypeOf e.View Is String Then Application.Navigating(Me, e)
        Dim OldPage As IPage = GetPage()
        If OldPage IsNot Nothing Then OldPage.UnLoad()
        If PageSpecificMenuitems IsNot Nothing Then
            For Each item As ToolStripItem In PageSpecificMenuitems
                KillMenuitem(item, MenuStrip.Items)
            Next
            PageSpecificMenuitems.Clear()
        End If

        _CurrentView = e.View
        CurrentViews.Push(e.View)
        Dim Page As IPage = GetPage()
        _PadView = Page IsNot Nothing AndAlso Page.Pad
        WizardView.Padding = If(_PadView, New Padding(6), Padding.Empty)
        ShowAlternateViews(Page)
        If Page IsNot Nothing Then Page.BeforeLoad(Me)
        SetMaxTitleWidth()
    End Sub

    ''' <summary>
    ''' Adds a page's own menu; it stays until another view is shown.
    ''' </summary>
    Public Function RegisterMenuItem(ByVal MenuItem As ToolStripItem) As ToolStripItem Implements IWindowsDesktop.RegisterMenuItem
        If PageSpecificMenuitems Is Nothing Then PageSpecificMenuitems = New List(Of ToolStripItem)
        Dim Index As Integer = MenuStrip.Items.IndexOf(HelpToolStripMenuItem)
        If Index < 0 Then Index = MenuStrip.Items.Count
        MenuStrip.Items.Insert(Index, MenuItem)
        PageSpecificMenuitems.Add(MenuItem)
        Return MenuItem
    End Function

    Private Sub NavigationController_Navigated(ByVal sender As Object, ByVal e As NavigationEventArgs) Handles NavigationController.Navigated
        LabelTitle.Text = e.Title
        SetCurrentItem(e)
    End Sub

    ''' <summary>
    ''' The item navigated to: the view's own data item, else the plan item with the key's id.
    ''' </summary>
    Private Sub SetCurrentItem(ByVal e As NavigationEventArgs)
        CleanupCurrentItem()
        If TypeOf e.View Is IDataItemConsumer Then
            CurrentItem = CType(e.View, IDataItemConsumer).DataItem
        Else
            CurrentItem = FindDataItem(e.Key)
        End If
        If TypeOf CurrentItem Is Expert.IQualifiers AndAlso _DocumentContext.CurrentDocument.ContentModel.ExpertModel IsNot Nothing Then
            QualifiedItem = New QualifiedObserver(CType(CurrentItem, Expert.IQualifiers), _DocumentContext.CurrentDocument.ContentModel.ExpertModel)
        End If
        UpdateStatus()
    End Sub

    Private Function FindDataItem(ByVal LongID As String) As IDataItem
        If _DocumentContext Is Nothing OrElse _DocumentContext.CurrentDocument Is Nothing OrElse String.IsNullOrEmpty(LongID) Then Return Nothing
        Dim Parsed As New Fact.ParseLongID(LongID)
        With _DocumentContext.CurrentDocument.ContentModel.Data.DataGroups
            If String.IsNullOrEmpty(Parsed.GroupID) OrElse Not .Contains(Parsed.GroupID) Then Return Nothing
            If Not .Item(Parsed.GroupID).Contains(Parsed.ID) Then Return Nothing
            Return .Item(Parsed.GroupID).Item(Parsed.ID)
        End With
    End Function

    Private Sub CleanupCurrentItem()
        If QualifiedItem IsNot Nothing Then QualifiedItem.Detach()
        QualifiedItem = Nothing
        CurrentItem = Nothing
        UpdateStatus()
    End Sub

    Private Sub CurrentItem_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Handles CurrentItem.PropertyChanged
        Select Case e.PropertyName
            Case "Status"
                UpdateStatus()
            Case "Title"
                LabelTitle.Text = CType(CurrentItem, ITitle).Title
        End Select
    End Sub

    ''' <summary>
    ''' An item that no longer qualifies for the plan can't have its status set.
    ''' </summary>
    Private Sub QualifiedItem_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Handles QualifiedItem.PropertyChanged
        UpdateStatus()
    End Sub

#End Region

#Region "Item status"

    ''' <summary>
    ''' The status button shows the current plan item's status; it is hidden for anything else.
    ''' </summary>
    Private Sub UpdateStatus()
        Dim Item As PlanItem = TryCast(CurrentItem, PlanItem)
        StatusDropDown.Available = Item IsNot Nothing AndAlso Item.Status <> PlanItemStatus.NotApplicable
        If Not StatusDropDown.Available Then Return
        StatusDropDown.Enabled = QualifiedItem Is Nothing OrElse QualifiedItem.Value

        Dim Selected As ToolStripMenuItem
        Select Case Item.Status
            Case PlanItemStatus.Completed
                Selected = CompleteToolStripMenuItem
            Case PlanItemStatus.InProgress
                Selected = InProgressToolStripMenuItem
            Case Else
                Selected = NotStartedToolStripMenuItem
        End Select
        For Each MenuItem As ToolStripMenuItem In StatusDropDown.DropDownItems
            MenuItem.Checked = MenuItem Is Selected
        Next
        StatusDropDown.Text = Selected.Text.Replace("&", "")
        StatusDropDown.Image = Selected.Image
    End Sub

    ''' <summary>
    ''' Saves the status into the plan item. SaveIfPresent keeps the status as chosen, where Save
    ''' would turn Not started into In progress.
    ''' </summary>
    Private Sub SetStatus(ByVal Status As PlanItemStatus)
        Dim Item As PlanItem = TryCast(CurrentItem, PlanItem)
        If Item Is Nothing Then Return
        Item.Status = Status
        Item.SaveIfPresent()
    End Sub

    Private Sub CompleteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CompleteToolStripMenuItem.Click
        SetStatus(PlanItemStatus.Completed)
    End Sub

    Private Sub InProgressToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles InProgressToolStripMenuItem.Click
        SetStatus(PlanItemStatus.InProgress)
    End Sub

    Private Sub NotStartedToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NotStartedToolStripMenuItem.Click
        SetStatus(PlanItemStatus.NotStarted)
    End Sub

#End Region

#Region "Wizard navigator"

    Private WriteOnly Property CanGoBack As Boolean Implements IWizardNavigator.CanGoBack
        Set(ByVal value As Boolean)
            BackToolStripButton.Enabled = value
            BackToolStripMenuItem.Enabled = value
        End Set
    End Property

    Private WriteOnly Property CanGoNext As Boolean Implements IWizardNavigator.CanGoNext
        Set(ByVal value As Boolean)
            NextToolStripButton.Enabled = value
            NextToolStripMenuItem.Enabled = value
        End Set
    End Property

    Private WriteOnly Property AtStart As Boolean Implements IWizardNavigator.AtStart
        Set(ByVal value As Boolean)
            _AtStart = value
            CanGoBack = Not value
        End Set
    End Property

    Private WriteOnly Property AtEnd As Boolean Implements IWizardNavigator.AtEnd
        Set(ByVal value As Boolean)
            _AtEnd = value
            CanGoNext = Not value
        End Set
    End Property

    ''' <summary>
    ''' No task is left after the current one.
    ''' </summary>
    Private Sub WizardController_Close(ByVal sender As Object, ByVal e As EventArgs) Handles WizardController.Close
        AtEnd = True
    End Sub

    ''' <summary>
    ''' Moves the wizard makes by itself (Back, Next, the task pane) reach the outlines too.
    ''' </summary>
    Private Sub WizardController_Navigated(ByVal Sender As Object, ByVal e As NavigationEventArgs) Handles WizardController.Navigated
        NavigationController.OnNavigate(e)
    End Sub

#End Region

#Region "Toolbar"

    ''' <summary>
    ''' Builds the toolbar as the product's list gives it, in the same way as the main menu: a
    ''' predefined item is the designer's button named by its key plus "ToolStripButton".
    ''' </summary>
    Private Sub LoadToolbar(ByVal ToolbarList As ToolbarList)
        Dim Index As Int32 = 0
        With Me.ToolStrip.Items
            For Each Item As ToolbarItem In ToolbarList
                If TypeOf Item Is PredefinedToolbarItem Then
                    Dim Button As ToolStripItem = .Item(Item.Key & "ToolStripButton")
                    If Not String.IsNullOrEmpty(Item.Text) Then Button.Text = Item.Text
                    If Item.Image IsNot Nothing Then Button.Image = Item.Image
                    .Insert(Index, Button)
                ElseIf TypeOf Item Is SeparatorToolbarItem Then
                    .Insert(Index, New ToolStripSeparator)
                ElseIf TypeOf Item Is CustomToolbarItem Then
                    If TypeOf Item Is FeatureToolbarItem Then
                        CType(Item, CustomToolbarItem).Action = New DelegateEventHandler(Of EventArgs)(AddressOf Me.ToolbarFeatureHandler)
                    End If
                    .Insert(Index, New CustomToolStripButtonItem(CType(Item, CustomToolbarItem)))
                End If
                Index += 1
            Next
            For RemoveIndex As Int32 = .Count - 1 To Index Step -1
                .RemoveAt(RemoveIndex)
            Next
        End With
    End Sub

#End Region

#Region "Full screen"

    Private FullScreenFromMaximized As Boolean

    ''' <summary>
    ''' Full screen hides the task pane and the outline and spreads the window, without its
    ''' border, over the screen; leaving it puts back the window and both panes as they were.
    ''' </summary>
    Public Property FullScreen As Boolean
        Get
            Return _FullScreen
        End Get
        Set(ByVal value As Boolean)
            If _FullScreen = value Then Return
            _FullScreen = value
            If value Then
                TaskListWasVisible = Not SplitContainer1.Panel1Collapsed
                OutlineWasVisible = Not SplitContainer2.Panel2Collapsed
                FullScreenFromMaximized = WindowState = FormWindowState.Maximized
                LastLocation = Location
                LastSize = Size
                SplitContainer1.Panel1Collapsed = True
                SplitContainer2.Panel2Collapsed = True
                FormBorderStyle = FormBorderStyle.None
                WindowState = FormWindowState.Normal
                WindowState = FormWindowState.Maximized
            Else
                FormBorderStyle = FormBorderStyle.Sizable
                WindowState = FormWindowState.Normal
                Location = LastLocation
                Size = LastSize
                If FullScreenFromMaximized Then WindowState = FormWindowState.Maximized
                SplitContainer1.Panel1Collapsed = Not TaskListWasVisible
                SplitContainer2.Panel2Collapsed = Not OutlineWasVisible
            End If
            FullScreenToolStripMenuItem.Checked = value
            FullScreenToolStripButton.Checked = value
            TasksToolStripButton.Checked = Not SplitContainer1.Panel1Collapsed
            TasksToolStripMenuItem.Checked = Not SplitContainer1.Panel1Collapsed
            OutlineToolStripButton.Checked = Not SplitContainer2.Panel2Collapsed
            OutlineToolStripMenuItem.Checked = Not SplitContainer2.Panel2Collapsed
            RaiseEvent FullScreenChanged(Me, EventArgs.Empty)
        End Set
    End Property

    ''' <summary>
    ''' Full screen as the user asks for it from the View menu or the navigation bar.
    ''' </summary>
    Private Property ForceFullScreen As Boolean
        Get
            Return FullScreen
        End Get
        Set(ByVal value As Boolean)
            FullScreen = value
        End Set
    End Property

#End Region

#Region "Layout"

    ''' <summary>
    ''' The title takes the width above the view, or less when the page asks for it.
    ''' </summary>
    Private Sub SetMaxTitleWidth()
        Dim Width As Integer = WizardView.Right - LabelTitle.Left
        Dim Page As IPage = GetPage()
        If Page IsNot Nothing AndAlso Page.MaxTitleWidth > 0 Then Width = Math.Min(Width, Page.MaxTitleWidth)
        LabelTitle.Width = Math.Max(Width, 0)
    End Sub

    ''' <summary>
    ''' The view starts below the title, whatever the title's font.
    ''' </summary>
    Private Sub LabelTitle_FontChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LabelTitle.FontChanged
        LabelTitle.Height = LabelTitle.PreferredHeight
        Dim Bottom As Integer = WizardView.Bottom
        WizardView.Top = LabelTitle.Bottom + 6
        WizardView.Height = Math.Max(Bottom - WizardView.Top, 0)
    End Sub

    ''' <summary>
    ''' The desktop's font reaches its bars; the title is larger and bold.
    ''' </summary>
    Private Sub Desktop_FontChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.FontChanged
        MenuStrip.Font = Me.Font
        ToolStrip.Font = Me.Font
        NavigationToolStrip.Font = Me.Font
        LabelTitle.Font = New Font(Me.Font.FontFamily, Me.Font.Size + 4, FontStyle.Bold)
    End Sub

    ''' <summary>
    ''' A document opened from the start screen's samples is set up once the desktop shows. On the
    ''' first run the task pane gets its default width here, which the split container refuses
    ''' before the window has its size.
    ''' </summary>
    Private Sub Desktop_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        If Not My.Settings.RanOnce Then
            SplitContainer1.SplitterDistance = My.Settings.TaskWidth
        End If
        If SetupDocumentWhenVisible Then
            SetupDocumentWhenVisible = False
            Application.SetupDocument()
        End If
    End Sub

#End Region

End Class
