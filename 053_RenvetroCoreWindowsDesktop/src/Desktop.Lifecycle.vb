' The Desktop main window's lifecycle: building it, loading and saving its layout, closing it,
' printing, menus and launched features. The constructor links the wizard controller, the wizard
' view and this form, registers the views with NavigationController, and fills the toolbar and
' main menu from the product configuration. Load restores the window layout from user settings,
' builds the Insert menu and hooks print handlers on the outlines. Closing prompts to save a dirty
' document, then saves the layout and tears down the handlers in order. Navigation raised by
' Application goes to NavigationController and other navigation to the wizard; features started
' from menus stay subscribed until they shut down.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Renvetro.Core.Feature
Imports Renvetro.Data
Imports Renvetro.Document
Imports Renvetro.Core.Configuration
Imports Renvetro.Windows
Imports Renvetro.Core.Windows
Imports Renvetro.Wizard
Imports Renvetro.Views
Imports Renvetro.Collections
Imports Renvetro.Editor
Imports Renvetro.Core
Imports Renvetro.Core.ComponentModel
Imports Renvetro.Import
Imports Renvetro.Events
Imports Renvetro.Core.Events
Imports Renvetro.Core.Environment
Imports Renvetro.Core.Logging
Imports Renvetro.Outline

Partial Public Class Desktop
    Inherits System.Windows.Forms.Form
    Implements IWindowsDesktop
    Implements IView
    Implements IWizardNavigator

#Region "Properties"
    ''' <summary>
    ''' Receives navigation both from Application, through NavigationHandler, and from WizardView or
    ''' running features, through OnNavigate; the constructor registers the participating views with
    ''' it and FormClosed clears it.
    ''' </summary>
    Private WithEvents NavigationController As New NavigationController
    Private WithEvents Importer As Renvetro.Core.Import.IImporter
    Private WithEvents QualifiedItem As QualifiedObserver
    Private WithEvents CurrentItem As IDataItem


    Private CurrentViews As New Stack(Of Object)

    Private WithEvents UserTemplates As Templates

    ''' <summary>
    ''' Becomes True only at the end of LoadDesktopSettings, after the saved layout has been applied
    ''' to the controls.
    ''' </summary>
    Private Loaded As Boolean = False

    Private DefaultSection As String = "Sections/PlanBody"

#End Region


#Region "Windows API calls, for restart and shutdown"

#Region "OS version code"

    ''' <summary>
    ''' Standard Windows message and flag values: WM_QUERYENDSESSION, ENDSESSION_CLOSEAPP (carried
    ''' in lParam) and WM_ENDSESSION.
    ''' </summary>
    Private WM_QUERYENDSESSION As Int32 = &H11
    Private ENDSESSION_CLOSEAPP As Int32 = &H1
    Private WM_ENDSESSION As Int32 = &H16

    'Declare the RegisterApplicationRestart Function, not in VB 6 API or VB .Net interop !
    Private Declare Function RegisterApplicationRestart Lib "kernel32" (ByVal pwzCommandLine As Object, ByVal dwFlags As Integer) As Int32

    ''' <summary>
    ''' The base class processes the message first. On a session query or end whose lParam equals
    ''' ENDSESSION_CLOSEAPP, edits in the open view are written to the document and
    ''' Application.RegisterForRestart is called. Other values, such as an ordinary logoff, are left
    ''' to the base handling and the close path.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
        MyBase.WndProc(msg)
        If (msg.Msg = WM_QUERYENDSESSION Or msg.Msg = WM_ENDSESSION) Then
            'Query or End, restart or shutdown
            If (Convert.ToInt32(msg.LParam.ToString()) = ENDSESSION_CLOSEAPP) Then
                Save_CurrentView()
                Application.RegisterForRestart()
            End If
        End If
    End Sub

    ''' <summary>
    ''' True for the NT platform with major version above 5: 6.0 gives True, and 5.1 gives False
    ''' because 5 is not greater than 5. Desktop_Load uses it to decide whether to call
    ''' RegisterApplicationRestart.
    ''' </summary>
    Private Shared Function RunningVistaOrLater() As Boolean
        Return System.Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso System.Environment.OSVersion.Version.Major > 5
    End Function


#End Region

#End Region

    ''' <summary>
    ''' Used before closing, printing, previewing and session end, so edits held in the open editor
    ''' reach the document before it is checked or output.
    ''' </summary>
    Private Sub Save_CurrentView()
        SaveView(_CurrentView)

    End Sub
    ''' <summary>
    ''' The tab strip below the page follows the page's editor when it offers alternate views, as
    ''' tables and charts do; it is hidden until the editor displays a view that has some.
    ''' </summary>
    Private Sub ShowAlternateViews(ByVal Page As IPage)
        ' The tab strip's current view is reset before the new view is assigned. A Nothing page,
        ' or an editor that does not implement IDisplayAlternateView, leaves View as Nothing.
        AlternateViewsTabStrip.CurrentView = Nothing
        AlternateViewsTabStrip.View = If(Page Is Nothing, Nothing, TryCast(Page.Editor, Views.AlternateViews.IDisplayAlternateView))
    End Sub

    Private Sub SaveView(ByVal View As Object)
        ' A page is unwrapped to its editor. Only an IEditableView is saved; any other object,
        ' including Nothing, is ignored without error.
        If TypeOf View Is IPage Then View = CType(View, IPage).Editor
        If TypeOf View Is IEditableView Then
            CType(View, IEditableView).Save()
        End If
    End Sub

    ''' <summary>
    ''' Navigation raised by Application (the jump to what an import added) goes to the navigation
    ''' controller, titled with the item's title, once the outlines are drawn anew with the imported
    ''' items. Everything else goes to the wizard, and a step the wizard cannot find is shown
    ''' directly by the WizardView.
    ''' </summary>
    Public Sub NavigationHandler(ByVal Sender As Object, ByVal EventArgs As NavigationEventArgs) Implements IView.NavigationHandler
        If Sender Is Application Then
            ' LoadDocument runs before the title lookup and the navigation, so the item being
            ' navigated to is present in the redrawn outlines.
            LoadDocument()
            ' The title is replaced only when the found item implements ITitle. Otherwise the
            ' title already in EventArgs is kept.
            If TypeOf FindDataItem(EventArgs.Key) Is ITitle Then EventArgs.Title = CType(FindDataItem(EventArgs.Key), ITitle).Title
            NavigationController.OnNavigate(EventArgs)
        Else
            Try
                WizardController.Navigate(EventArgs)
            Catch ex As StepNotFoundException
                ' If ResolveView returns False, the navigation is dropped without any message.
                If ResolveView(EventArgs) Then WizardView.ShowStep(EventArgs)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Handles WizardView.Navigate and, through RunFeature, the Navigate event of features that are
    ''' navigators. Both are forwarded unchanged to NavigationController.
    ''' </summary>
    Private Sub OnNavigate(ByVal Sender As Object, ByVal EventArgs As NavigationEventArgs) Handles WizardView.Navigate
        NavigationController.OnNavigate(EventArgs)
    End Sub

    Public Sub New(ByVal Application As Application)
        ' InitializeComponent must run first, because every later step uses designer-created
        ' controls such as TaskWizard, WizardView and the file dialogs.
        Me.InitializeComponent()
        Me.Application = Application
        Me.WizardController = New Renvetro.Wizard.WizardController
        Me.WizardController.AddOutline(Me.TaskWizard.WizardOutline)

        ' The controller and the view both call back into this form as their navigator. The
        ' controller also drives WizardView directly.
        Me.WizardController.Navigator = Me
        Me.WizardView.Navigator = Me
        Me.WizardController.WizardView = Me.WizardView

        Me.Icon = Application.Product.Icon
        Dim Properties As Renvetro.Core.Properties = Application.Product.Properties
        ' Both file dialogs take their default extension and filters from the product properties,
        ' so the save and open file types are set per product.
        Me.SaveFileDialog.DefaultExt = Properties.DocumentExtension
        Me.SaveFileDialog.Filter = Properties.SaveFileFilter
        Me.OpenFileDialog.DefaultExt = Properties.DocumentExtension
        Me.OpenFileDialog.Filter = Properties.OpenFileFilter

        ' Registration list for NavigationController: the form, the wizard view, the document
        ' outline, the Everything outline and the task wizard.
        Me.NavigationController.Add(Me)
        Me.NavigationController.Add(Me.WizardView)
        Me.NavigationController.Add(Me.DocumentOutline)
        Me.NavigationController.Add(Me.AllItems.Everything)
        Me.NavigationController.Add(Me.TaskWizard)

        ' The toolbar and the main menu are built from the product configuration, so the designer
        ' items act as a pool that LoadMenuItems reorders and prunes.
        Me.LoadToolbar(Application.Product.ToolbarList)
        Me.LoadMainmenu(Application.Product.MainMenu)

        Me.Font = SystemFonts.IconTitleFont
    End Sub

#Region "Form Setup and interaction"

#Region "Auto Save code"

    ''' <summary>
    ''' True only while Desktop_FormClosed is tearing the window down, and reset to False at its
    ''' end.
    ''' </summary>
    Private FormClosingInProgress As Boolean = False


    ''' <summary>
    ''' The order of steps matters. The layout is saved while the controls still hold their sizes.
    ''' Then the application and the outlines are closed, the current item is cleaned up, navigation
    ''' registrations are cleared, the document type handler is removed, and WizardView is disposed
    ''' last.
    ''' </summary>
    Private Sub Desktop_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        FormClosingInProgress = True
        SaveDesktopSettings()
        Application.Close()
        Me.TaskWizard.OutlineItems = Nothing

        CleanupCurrentItem()
        NavigationController.Clear()

        'Force the layout to remove the document type.
        If Not DocumentType Is Nothing AndAlso TypeOf DocumentType Is INotifyPropertyChanged Then
            ' Removing the delegate stops the document type from holding a reference to this form
            ' after it closes.
            RemoveHandler CType(DocumentType, INotifyPropertyChanged).PropertyChanged, AddressOf DocumentType_PropertyChanged
        End If
        Me.WizardView.Dispose()
        FormClosingInProgress = False
    End Sub

    Private Sub Desktop_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a close started by the user can be cancelled by the save prompt. Other close
        ' reasons, such as a Windows shutdown, skip this check.
        If e.CloseReason = CloseReason.UserClosing Then
            If Not CanClose() Then
                e.Cancel = True
            End If
        End If
    End Sub

    Public Function CanClose() As Boolean Implements IWindowsDesktop.CanClose
        ' The open view is saved first, so its pending edits count toward IsDirty.
        Save_CurrentView()

        ' Returns True when there is no document or it has no unsaved changes. Yes returns True
        ' only if the save succeeds. Cancel returns False, and No returns True without saving.
        If Not _DocumentContext.CurrentDocument Is Nothing AndAlso _
           _DocumentContext.CurrentDocument.IsDirty Then
            Dim MessageBoxResult As DialogResult
            Dim Title As String

            ' A document never saved has no file name and uses the application's document title.
            ' Otherwise only the name part is shown, so C:\Work\Plan.ext becomes Plan.ext.
            If String.IsNullOrEmpty(_DocumentContext.Filename) Then
                Title = Application.GetDocumentTitle()
            Else
                Title = My.Computer.FileSystem.GetName(_DocumentContext.Filename)
            End If

            MessageBoxResult = MessageBox.Show("Do you want to save the changes to " & Title & "?", _
                                Application.Product.Properties.ProductName, _
                                MessageBoxButtons.YesNoCancel, _
                                MessageBoxIcon.Warning)

            Select Case MessageBoxResult
                Case DialogResult.Yes
                    If String.IsNullOrEmpty(_DocumentContext.Filename) Then
                        Me.SaveFileDialog.FileName = Application.GetDefaultFilename
                        ' OrElse skips SaveAs when the dialog is dismissed. Either a dismissed
                        ' dialog or a failed SaveAs keeps the window open.
                        If Me.SaveFileDialog.ShowDialog() <> DialogResult.OK OrElse _
                           Not _DocumentContext.SaveAs(Me.SaveFileDialog.FileName) Then
                            Return False
                        End If
                    Else
                        If Not _DocumentContext.Save() Then
                            Return False
                        End If
                    End If
                    Return True
                Case DialogResult.Cancel
                    ' The document didn't get saved, so we don't want to lose it
                    ' If we dont treat the cancel as special then we can lose the document
                    ' if we are shutting down.
                    Return False
                Case Else
                    ' Dont save the document, so just remove it
                    ' and let the close continue.
                    Return True
            End Select
        End If
        ' Document wasn't loaded so no need to save it.
        Return True
    End Function

#End Region

    Private Sub Desktop_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Restart registration uses the kernel32 call with no command line and flags 0, and only
        ' on version 6 or later.
        If RunningVistaOrLater() Then
            RegisterApplicationRestart(Nothing, 0)
        End If

        Me.LoadDesktopSettings()

        Dim DataType As DataType
        Dim Outline As OutlineBase

        With Me.InsertToolStripMenuItem.DropDownItems
            ' Adds one Insert menu entry per data type that can be inserted, in the order the
            ' product lists them.
            For Each DataType In Me.Application.Product.DataItemInfo.DataTypes
                If DataType.CanBeInserted Then
                    ' The text is the type name plus an ellipsis, so a type named Task gives
                    ' "Task...". The item's Name holds DataType.Id for the click handler.
                    With .Add(DataType.Name & "...", DataType.SmallImage, AddressOf InsertItem_Click)
                        .Name = DataType.Id
                    End With
                End If
            Next
        End With
        ' Every outline in AllItems raises its print and preview requests into the same handlers
        ' as DocumentOutline.
        For Each Outline In Me.AllItems.Outlines
            AddHandler Outline.PrintPreview, AddressOf PrintPreview
            AddHandler Outline.Print, AddressOf Print
        Next
        ' Must run after LoadDesktopSettings and the menu setup, because it rebuilds the New
        ' submenu from the application's templates.
        UpdateTemplates()

    End Sub
    ''' <summary>
    ''' Three cases are handled. If the node is the outline's current parent, only its own relation
    ''' node is used. Its ParentNode and SiblingNodes are captured before it is put in the temporary
    ''' collection and written back after output. Otherwise GetRelationships builds a fresh
    ''' item-under-section tree, or the item alone when there is no parent.
    ''' </summary>
    Private Sub PrintPreview(ByVal sender As Object, ByVal e As ItemActionEventArgs) Handles DocumentOutline.PrintPreview
        Me.Save_CurrentView()
        Dim Parent As IOutlineNode = CType(sender, OutlineBase).GetCurrentParent
        Dim Nodes As IOutlineNodeCollection
        Dim Factory As Data.OutlineFactory(Of OutlineNode)
        Dim ParentNode As RelationNode = Nothing
        Dim RelationNodes As IRelationNodeCollection
        Dim SiblingNodes As RelationNodeCollection = Nothing
        If e.Node Is Parent Then
            ParentNode = e.Node.RelationNode.ParentNode
            SiblingNodes = e.Node.RelationNode.SiblingNodes
            RelationNodes = New RelationNodeCollection
            RelationNodes.Add(e.Node.RelationNode)
        ElseIf Not Parent Is Nothing Then
            RelationNodes = GetRelationships(e.Node.LongID, Parent.LongID)
        Else
            RelationNodes = GetRelationships(e.Node.LongID, Nothing)
        End If

        ' The factory builds the printable nodes from the content model, the chosen relations and
        ' the "PlanSettings" setting group. Both the nodes and the factory are disposed after the
        ' preview returns.
        Factory = New Data.OutlineFactory(Of OutlineNode)(_DocumentContext.CurrentDocument.ContentModel, RelationNodes, _DocumentContext.CurrentDocument.ContentModel.Data.SettingGroups("PlanSettings"))
        Nodes = Factory.CreateNodeCollection
        Application.Product.Printer.Preview(DocumentContext.CurrentDocument, Me, Nodes)
        Nodes.Dispose()
        Factory.Dispose()
        ' The parent link takes priority. SiblingNodes is restored only when there was no parent
        ' to restore, and neither is restored outside the first case.
        If ParentNode Is Nothing = False Then
            e.Node.RelationNode.ParentNode = ParentNode
        ElseIf SiblingNodes Is Nothing = False Then
            e.Node.RelationNode.SiblingNodes = SiblingNodes
        End If

    End Sub

    ''' <summary>
    ''' Follows the same three-case relation setup and restore as PrintPreview, but sends the nodes
    ''' to Printer.Print with False as the last argument.
    ''' </summary>
    Private Sub Print(ByVal sender As Object, ByVal e As ItemActionEventArgs) Handles DocumentOutline.Print
        Me.Save_CurrentView()
        Dim Parent As IOutlineNode = CType(sender, OutlineBase).GetCurrentParent
        Dim Nodes As IOutlineNodeCollection
        Dim Factory As Data.OutlineFactory(Of OutlineNode)
        Dim ParentNode As RelationNode = Nothing
        Dim RelationNodes As IRelationNodeCollection
        Dim SiblingNodes As RelationNodeCollection = Nothing
        If e.Node Is Parent Then
            ParentNode = e.Node.RelationNode.ParentNode
            SiblingNodes = e.Node.RelationNode.SiblingNodes
            RelationNodes = New RelationNodeCollection
            RelationNodes.Add(e.Node.RelationNode)
        ElseIf Not Parent Is Nothing Then
            RelationNodes = GetRelationships(e.Node.LongID, Parent.LongID)
        Else
            RelationNodes = GetRelationships(e.Node.LongID, Nothing)
        End If
        Factory = New Data.OutlineFactory(Of OutlineNode)(_DocumentContext.CurrentDocument.ContentModel, RelationNodes, _DocumentContext.CurrentDocument.ContentModel.Data.SettingGroups("PlanSettings"))
        Nodes = Factory.CreateNodeCollection
        Application.Product.Printer.Print(DocumentContext.CurrentDocument, Me, Nodes, False)
        Nodes.Dispose()
        Factory.Dispose()

        If Not ParentNode Is Nothing Then
            e.Node.RelationNode.ParentNode = ParentNode
        ElseIf Not SiblingNodes Is Nothing Then
            e.Node.RelationNode.SiblingNodes = SiblingNodes
        End If
    End Sub

    ''' <summary>
    ''' Both IDs are long IDs, split by ParseLongID into ID and GroupID. With a section, the result
    ''' is one parent node that contains the item. With Nothing or an empty string, the result is
    ''' the item alone.
    ''' </summary>
    Private Shared Function GetRelationships(ByVal ItemId As String, ByVal SectionId As String) As IRelationNodeCollection
        Dim ParsLongID As Fact.ParseLongID
        Dim Child As RelationNode
        Dim Relations As New RelationNodeCollection
        Dim Parent As RelationNode = Nothing
        ParsLongID = New Fact.ParseLongID(ItemId)
        Child = New RelationNode(ParsLongID.ID, ParsLongID.GroupID)

        If Not String.IsNullOrEmpty(SectionId) Then
            Dim ParsedSectionID As New Fact.ParseLongID(SectionId)
            Parent = New RelationNode(ParsedSectionID.ID, ParsedSectionID.GroupID)
            Parent.Nodes.Add(Child)
            Relations.Add(Parent)
        Else
            ' no parent section, so just show the item in the context of the whole document.
            Relations.Add(Child)
        End If
        Return Relations
    End Function


    ''' <summary>
    ''' Click handlers are removed before the items are cleared, so the discarded items hold no
    ''' delegates to this form.
    ''' </summary>
    Private Sub UpdateTemplates()
        Dim Templates As IList(Of Template)
        Dim Template As Template
        Dim TemplateMenuItem As NewMenuItem

        For Each item As NewMenuItem In Me.NewToolStripMenuItem.DropDownItems
            RemoveHandler item.Click, AddressOf NewTemplateToolStripMenuItem_Click
        Next

        Templates = Me.Application.GetAllTemplates
        Me.NewToolStripMenuItem.DropDownItems.Clear()

        ' With more than one template, each gets its own submenu entry under "&New". With a single
        ' template the label carries its name, so a template named Plan gives "&New Plan".
        If Templates.Count > 1 Then
            For Each Template In Templates
                TemplateMenuItem = New NewMenuItem(Template)
                Me.NewToolStripMenuItem.DropDownItems.Add(TemplateMenuItem)
                AddHandler TemplateMenuItem.Click, AddressOf NewTemplateToolStripMenuItem_Click
            Next
            Me.NewToolStripMenuItem.Text = "&New"
        Else
            Me.NewToolStripMenuItem.Text = "&New " & Templates(0).Name
        End If
    End Sub

#Region " Save and Load Desktop settings "

    Private Sub LoadDesktopSettings()
        Dim Settings As My.MySettings = My.Settings

        ' A later run switches to Normal before restoring the bounds, then maximizes if needed. On
        ' the first run the Windows default bounds are used and written back into the settings.
        If Settings.RanOnce Then
            ' given the way it changes size when changing states,
            ' we must first go to windowstate normal to go to maximized later
            Me.WindowState = FormWindowState.Normal

            Me.Location = Settings.Location
            Me.Size = Settings.Size

            If Settings.Maximized Then
                Me.WindowState = FormWindowState.Maximized
            End If
        Else
            ' Run Once, make default startup same as windows default
            ' special handling for windows default
            ' use shown to adjust tasks width as there is no way to do this
            ' directly because of splitcontainer panel sizing restrictions
            ' for minimial size
            Me.StartPosition = FormStartPosition.WindowsDefaultBounds
            Settings.Size = Me.Size
            Settings.Location = Me.Location
        End If

        Me.ToolStrip.Visible = Settings.ShowToolbar
        Me.SplitContainer2.Panel2Collapsed = Not Settings.ShowOutline
        Me.SplitContainer1.Panel1Collapsed = Not Settings.ShowTasks
        Me.SplitCollapser1.ExpandablePanel.Expanded = Settings.ShowAllItems
        Me.FullScreen = Settings.Fullscreen

        If (Settings.RanOnce) Then
            Me.SplitContainer1.SplitterDistance = Settings.TaskWidth
            ' The outline width is stored as a distance from the right edge. With a container
            ' width of 1000 and a stored width of 250, the splitter is placed at 750. A result of
            ' 0 or less leaves the splitter where it is.
            Dim OutlineWidth As Integer = Me.SplitContainer2.Width - Settings.OutlineWidth
            If OutlineWidth > 0 Then
                Me.SplitContainer2.SplitterDistance = OutlineWidth
            End If
            Me.SplitCollapser1.PanelSize = Settings.AllItemsHeight
        End If
        Settings = Nothing
        Me.Loaded = True

    End Sub


    Private Sub SaveDesktopSettings()

        Dim Settings As My.MySettings = My.Settings

        Settings.RanOnce = True

        ' A minimized window records WasMaximized, so the window never reopens in the minimized
        ' state.
        If Me.WindowState = FormWindowState.Minimized Then
            Settings.Maximized = Me.WasMaximized
        Else
            Settings.Maximized = Me.WindowState = FormWindowState.Maximized
        End If

        Settings.ShowToolbar = Me.ToolStrip.Visible
        Settings.ShowOutline = Not Me.SplitContainer2.Panel2Collapsed
        Settings.ShowTasks = Not Me.SplitContainer1.Panel1Collapsed
        Settings.ShowAllItems = Me.SplitCollapser1.ExpandablePanel.Expanded

        Settings.TaskWidth = Me.SplitContainer1.SplitterDistance
        ' Mirrors the load calculation: a width of 1000 with the splitter at 750 stores 250.
        Settings.OutlineWidth = Me.SplitContainer2.Width - Me.SplitContainer2.SplitterDistance
        Settings.Fullscreen = Me.FullScreen
        Settings.AllItemsHeight = Me.SplitCollapser1.PanelSize

        Settings.Save()
        Settings = Nothing
    End Sub

#End Region

#Region " Mainmenu configuration "

    Private Sub LoadMainmenu(ByVal MenubarList As Renvetro.Core.MenubarList)

        Me.LoadMenuItems(MenubarList, Me.MenuStrip.Items)
        ' Each View submenu whose key equals a data group Id gets a DropDownOpening handler and
        ' one blank placeholder item. Without an item, a WinForms menu item shows no drop-down to
        ' open.
        For Each DataGroup As DataGroup In Me.Application.Product.DataItemInfo.DataGroups
            If Me.ViewToolStripMenuItem.DropDownItems.ContainsKey(DataGroup.Id) Then
                With CType(Me.ViewToolStripMenuItem.DropDownItems(DataGroup.Id), ToolStripMenuItem)
                    AddHandler .DropDownOpening, AddressOf ViewGroupToolStripMenuItem_DropDownOpening
                    .DropDownItems.Add(New ToolStripMenuItem)
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each configured entry is placed at position Index in the list's order, and children are
    ''' loaded recursively. Predefined entries reuse designer items named Key plus
    ''' "ToolStripMenuItem" or "ToolStripSeparator". Custom entries are wrapped, and feature entries
    ''' have MenuFeatureHandler set as their action.
    ''' </summary>
    Private Sub LoadMenuItems(ByVal MenubarList As Renvetro.Core.MenubarList, ByVal MenuStripItems As ToolStripItemCollection)
        Dim Index As Int32 = 0
        Dim ToolStripMenuItem As ToolStripMenuItem
        For Each Item As MenubarItem In MenubarList
            If TypeOf Item Is PredefinedMenubarItem Then
                With CType(Item, PredefinedMenubarItem)
                    ToolStripMenuItem = CType(MenuStripItems(.Key & "ToolStripMenuItem"), ToolStripMenuItem)
                    If Not String.IsNullOrEmpty(.Text) Then
                        ToolStripMenuItem.Text = .Text
                    End If
                    If Not .Image Is Nothing Then
                        ToolStripMenuItem.Image = .Image
                    End If

                    MenuStripItems.Insert(Index, ToolStripMenuItem)


                    If Not .Items Is Nothing Then
                        Me.LoadMenuItems(.Items, ToolStripMenuItem.DropDownItems)
                    End If
                End With
            ElseIf TypeOf Item Is SeparatorMenubarItem Then
                MenuStripItems.Insert(Index, New System.Windows.Forms.ToolStripSeparator)
            ElseIf TypeOf Item Is PredefinedSeparatorItem Then
                With CType(Item, PredefinedSeparatorItem)
                    MenuStripItems.Insert(Index, CType(MenuStripItems(.Key & "ToolStripSeparator"), System.Windows.Forms.ToolStripSeparator))
                End With
            ElseIf TypeOf Item Is CustomMenubarItem Then
                With CType(Item, CustomMenubarItem)
                    If TypeOf Item Is FeatureMenubarItem Then
                        .Action = New DelegateEventHandler(Of EventArgs)(AddressOf Me.MenuFeatureHandler)
                    End If
                    ToolStripMenuItem = New CustomToolStripMenuItem(CType(Item, CustomMenubarItem))
                    MenuStripItems.Insert(Index, ToolStripMenuItem)

                    If Not .Items Is Nothing Then
                        Me.LoadMenuItems(.Items, ToolStripMenuItem.DropDownItems)
                    End If
                End With
            End If
            Index += 1
        Next
        ' Items from Index onward were not listed in the configuration and are removed. Removal
        ' goes from the end so the remaining indexes stay valid.
        For RemoveIndex As Int32 = MenuStripItems.Count - 1 To Index Step -1
            MenuStripItems.RemoveAt(RemoveIndex)
        Next
    End Sub
    Private Sub MenuFeatureHandler(ByVal sender As Object, ByVal e As EventArgs)
        ' The sender is the wrapper menu item, and the feature is read from the configured
        ' FeatureMenubarItem behind it.
        Me.RunFeature(CType(CType(sender, CustomToolStripMenuItem).CustomMenubarItem, FeatureMenubarItem).Feature)
    End Sub
    Private Sub ToolbarFeatureHandler(ByVal sender As Object, ByVal e As EventArgs)
        ' The toolbar counterpart of MenuFeatureHandler, reading the feature from the button's
        ' FeatureToolbarItem.
        Me.RunFeature(CType(CType(sender, CustomToolStripButtonItem).CustomToolbarItem, FeatureToolbarItem).Feature)
    End Sub
    ''' <summary>
    ''' A navigator feature's Navigate event is routed through OnNavigate to NavigationController.
    ''' The Shutdown subscription lets ShutdownFeature undo both subscriptions. The feature then
    ''' starts with the current document and this form.
    ''' </summary>
    Private Sub RunFeature(ByVal Feature As Renvetro.Core.Feature.IFeature)
        If TypeOf Feature Is Renvetro.Views.INavigator Then
            AddHandler CType(Feature, INavigator).Navigate, AddressOf Me.OnNavigate
        End If
        AddHandler Feature.Shutdown, AddressOf Me.ShutdownFeature
        Feature.Go(DocumentContext.CurrentDocument, Me)
    End Sub

    ''' <summary>
    ''' Removes exactly the handlers RunFeature added, so each run's subscriptions end when the
    ''' feature shuts down. Running the feature again subscribes afresh.
    ''' </summary>
    Private Sub ShutdownFeature(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf sender Is Renvetro.Views.INavigator Then
            RemoveHandler CType(sender, INavigator).Navigate, AddressOf Me.OnNavigate
        End If
        If TypeOf sender Is Renvetro.Core.Feature.IFeature Then
            RemoveHandler CType(sender, Renvetro.Core.Feature.IFeature).Shutdown, AddressOf Me.ShutdownFeature
        End If
    End Sub
#End Region

#End Region

End Class
