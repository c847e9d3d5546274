' Menu and toolbar handlers for the main desktop window. Most clicks go to one of three places:
' the document-wide `_Commands` collection by command id, the `Commands` of `CurrentComponent` or
' an outline by string key, or an `Application` method. Each `DropDownOpening` handler sets item
' `Enabled` states from the matching command's `Enabled()`, and the paired `DropDownClosed`
' handler turns them back on, so the items stay enabled while the menu is closed. Handlers that
' leave the page, save, print or mail call `Save_CurrentView` first. The spellcheck, find and
' replace commands share one start-node handler and one navigation handler.
Imports Renvetro.Core.Print
Imports System.IO
Imports Renvetro.Editor
Imports Renvetro.Events
Imports Renvetro.Core.HelpSystem
Imports System.ComponentModel
Imports Renvetro.Expert
Imports Renvetro.Wizard
Imports Renvetro.Data
Imports Renvetro.GUI
Imports System.Collections.ObjectModel
Imports Renvetro.Views
Imports Renvetro.Core.Requirements
Imports Renvetro.Core.Templates
Imports Renvetro.Core.Feature
Imports Renvetro.Core.Command
Imports Renvetro.Document
Imports Renvetro.Data.Command
Imports Renvetro.Core.Commands
Imports Renvetro.Core.Windows
Imports DevComponents.DotNetBar
Imports Renvetro.Core.Windows.Commands
Imports Renvetro.Data.Sections.Windows.Forms
Imports Renvetro.Documents.Windows.Forms
Imports Renvetro.Outline
Imports Renvetro.Core.Windows.Extensibility
Imports Renvetro.Core.Feature.Windows.Extensibility

Partial Public Class Desktop
	Inherits System.Windows.Forms.Form
	Implements IWindowsDesktop, Renvetro.Views.IView, Renvetro.Wizard.IWizardNavigator

#Region "Ribbon"

	''' <summary>
	''' Find the given ribbonitem in collection of ribbonItems 
	''' and remove it
	''' </summary>
	''' <returns>true if the command was found and removed, else false</returns>
	Private Shared Function KillMenuitem(ByVal Item As ToolStripItem, ByVal InItems As ToolStripItemCollection) As Boolean
		' Searches depth-first by reference, not by text or name: each item is compared with
		' `Item`, and each menu item's drop-down is then searched before moving to the next
		' sibling.
		For Each i As ToolStripItem In InItems
			If (i Is Item) Then
				If (TypeOf (i) Is ToolStripMenuItem) Then
					' Empties the found item's own sub-menu before removing it, so its children go
					' with it.
					CType(i, ToolStripMenuItem).DropDownItems.Clear()
				End If
				' The function returns right after `Remove` because the `For Each` enumerator must
				' not advance once the collection has changed.
				InItems.Remove(i)
				Return True
			Else
				' `AndAlso` means only menu items are descended into. A True from any depth ends
				' the whole search at once.
				If TypeOf (i) Is ToolStripMenuItem AndAlso KillMenuitem(Item, CType(i, ToolStripMenuItem).DropDownItems) Then
					Return True
				End If
			End If
		Next
		' Reached when the item is in neither this collection nor any nested drop-down, including
		' when the collection is empty.
		Return False
	End Function

#End Region 'Ribbon

#Region "Macro"

	''' <summary>
	''' Registering and unregistering a template are handled the same way: the template list is
	''' rebuilt from scratch.
	''' </summary>
	Private Sub UserTemplates_TemplateAction(ByVal sender As Object, ByVal TemplateAction As Renvetro.Core.Templates.TemplateActionEventArgs) Handles UserTemplates.RegisterTemplate, UserTemplates.UnregisterTemplate
		UpdateTemplates()
	End Sub

	Private WithEvents _UserSettings As UserSettings
	Public Property UserSettings() As UserSettings Implements IWindowsDesktop.UserSettings
		Get
			Return _UserSettings
		End Get
		Set(ByVal value As UserSettings)
			' The setter also rebinds the `WithEvents` field `UserTemplates` to the new settings'
			' `Templates`, so the register and unregister handlers above follow the new settings
			' object. Assigning Nothing throws when `.Templates` is read.
			_UserSettings = value
			UserTemplates = _UserSettings.Templates
		End Set
	End Property

	''' <summary>
	''' Copies from the source's current position to its end in 1024-byte chunks. Neither stream is
	''' rewound, flushed or closed here.
	''' </summary>
	Private Shared Sub CopyStream(ByVal Source As Stream, ByVal Dest As Stream)
		Const BufferSize As Integer = 1024
		Dim Buffer As Byte() = New Byte(BufferSize - 1) {}
		Dim Count As Integer
		Do
			' `Read` may return fewer bytes than asked for, so only `Count` bytes are written. For
			' a 2500-byte source the reads give 1024, 1024, 452 and then 0, which ends the loop.
			Count = Source.Read(Buffer, 0, BufferSize)
			If (Count = 0) Then Exit Do
			Dest.Write(Buffer, 0, Count)
		Loop
	End Sub

#End Region 'Macro

#Region "Spellcheck"

	''' <summary>
	''' Its `GetStartNode` and `VisitorNavigate` events are handled by the shared handlers below,
	''' together with those of the find and replace commands.
	''' </summary>
	WithEvents SpellcheckCommand As Renvetro.Spellcheck.RS.SpellcheckCommand

#End Region

#Region "Find"

	WithEvents FindCommand As Renvetro.FindAndReplace.FindCommand

#End Region 'Find

#Region "Replace"

	WithEvents ReplaceCommand As Renvetro.FindAndReplace.FindAndReplaceCommand

	Public ReadOnly Property UserDictionaryFile() As String
		Get
			' The dictionary lives under the roaming ApplicationData folder, in a subfolder named
			' by the product family, so products of one family share one custom dictionary file.
			Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Application.Product.Properties.Family + "\Custom.dct")
		End Get
	End Property

	Private Sub GetStartNode(ByVal sender As Object, ByVal e As Renvetro.Data.GetStartNodeEventArgs) Handles SpellcheckCommand.GetStartNode, FindCommand.GetStartNode, ReplaceCommand.GetStartNode
		' Every search and spellcheck pass starts at item 0 of the current document's
		' `CurrentOutline`, whatever is selected. This needs a current document to be open.
		e.StartNode = _DocumentContext.CurrentDocument.CurrentOutline(0)
	End Sub

	Private Sub VisitorNavigate(ByVal sender As Object, ByVal e As Renvetro.Data.VisitorNavigateEventArgs) Handles SpellcheckCommand.VisitorNavigate, FindCommand.VisitorNavigate, ReplaceCommand.VisitorNavigate
		' The node is announced through the desktop's own `Navigate` event using its `LongID`, the
		' node itself and its `CleanTitle`. If any listener sets `Cancel`, that is copied back and
		' stops the visitor.
		Dim args As New NavigationEventArgs(e.Node.LongID, e.Node, e.Node.CleanTitle)
		RaiseEvent Navigate(sender, args)
		e.Cancel = args.Cancel
		' The command needs an editor to work in. If the current view is not an editor, the editor
		' of the current page is used, or Nothing when there is no page.
		If Not TypeOf (_CurrentView) Is Renvetro.Editor.IEditorView Then
			Dim page As IPage = GetPage()
			If (page IsNot Nothing) Then
				e.EditorView = page.Editor
			Else
				e.EditorView = Nothing
			End If
		Else
			e.EditorView = CType(CurrentView, IEditorView)
		End If
	End Sub

#End Region 'Replace

#Region "CommandBars"

	Private Sub SecurePlanToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecurePlanToolStripMenuItem.Click
		' Backup, restore, secure plan, import and export are looked up by id in `_Commands` and
		' run without arguments.
		_Commands.Item(CommandId_SecurePlan).Execute()
	End Sub

	Private Sub BackupToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BackupToolStripMenuItem.Click
		_Commands.Item(CommandId_Backup).Execute()
	End Sub

	Private Sub RestoreToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RestoreToolStripMenuItem.Click
		_Commands.Item(CommandId_Restore).Execute()
	End Sub

	Private Sub SamplesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SamplesToolStripMenuItem.Click, SamplesToolStripButton.Click
		' The current view is saved before handing over to the application, so the action sees the
		' latest edits.
		Save_CurrentView()
		Application.BrowserForSamples()
	End Sub

	Private Sub SaveAsTemplateToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveAsTemplateToolStripMenuItem.Click
		Save_CurrentView()
		Application.SaveAsTemplate()
	End Sub

	Private Sub ImportToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportToolStripMenuItem.Click
		_Commands.Item(CommandId_Import).Execute()
	End Sub

	Private Sub ExportToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportToolStripMenuItem.Click
		_Commands.Item(CommandId_Export).Execute()
	End Sub

	Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
		Me.Close()
	End Sub

	Private Sub ToolStripButtonHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HomeToolStripButton.Click, HomeToolStripMenuItem.Click
		' Through the navigation controller, so the title, outline and task pane follow the page.
		NavigationController.OnNavigate(New NavigationEventArgs("Home"))
	End Sub

	Private Sub ToolStripButtonIntro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IntroToolStripButton.Click, IntroToolStripMenuItem.Click
		Save_CurrentView()
		Application.SetupDocument()
	End Sub

	Private Sub MenuSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveToolStripMenuItem.Click, SaveToolStripButton.Click
		' A re-entry guard: a second Save click while a save or a Save As dialog is running
		' returns at once.
		If (InSave = True) Then Return
		InSave = True
		Try
			' A document with no file name yet is routed to Save As. The `Return` still passes
			' through `Finally`, so `InSave` is reset either way.
			If (String.IsNullOrEmpty(_DocumentContext.Filename)) Then
				MenuSaveAs_Click(sender, e)
				Return
			End If
			Save_CurrentView()
			_DocumentContext.Save()
		Finally
			InSave = False
		End Try
	End Sub

	Private Sub MenuSaveAs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveAsToolStripMenuItem.Click
		' The dialog is prefilled with the current file name, or with the application's default
		' name for a document never saved.
		If String.IsNullOrEmpty(_DocumentContext.Filename) Then
			SaveFileDialog.FileName = Application.GetDefaultFilename()
		Else
			SaveFileDialog.FileName = _DocumentContext.Filename
		End If
		If SaveFileDialog.ShowDialog() = DialogResult.OK Then
			' The view is saved only after the user confirms, so cancelling the dialog leaves both
			' the view and the file untouched.
			Save_CurrentView()
			_DocumentContext.SaveAs(SaveFileDialog.FileName)
		End If
	End Sub

	Private Sub MenuOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OpenToolStripMenuItem.Click
		' `CanClose` comes before the dialog, so the user can keep the open document and no file
		' prompt appears.
		If Not CanClose() Then Return
		If OpenFileDialog.ShowDialog() = DialogResult.OK Then
			_DocumentContext.OpenDocument(OpenFileDialog.FileName, "Desktop")
		End If
	End Sub

	Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
		' When the New item has a drop-down of templates, clicking the parent does nothing and the
		' sub-items handle the click. Without sub-items, the product's first template (index 0) is
		' used.
		If NewToolStripMenuItem.DropDownItems.Count <> 0 Then Return
		If Not CanClose() Then Return
		Application.StartNewDocument(Application.Product.Templates.Item(0))
	End Sub

	Private Sub NewTemplateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		If Not CanClose() Then Return
		' Has no `Handles` clause, so it runs only for `NewMenuItem` entries it is attached to
		' with `AddHandler`. Each entry carries its own template.
		Application.StartNewDocument(CType(sender, NewMenuItem).Template)
	End Sub

	Private Sub EmailToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EmailToolStripMenuItem.Click
		Save_CurrentView()
		Application.SendEmail()
	End Sub

	Private Sub SaveToToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveToToolStripMenuItem.Click
		' The dialog is prefilled with the document title, not the file path.
		SaveFileDialog.FileName = Application.GetDocumentTitle()
		If SaveFileDialog.ShowDialog() = DialogResult.OK Then
			Save_CurrentView()
			_DocumentContext.SaveTo(SaveFileDialog.FileName)
		End If
	End Sub

	Private Sub FileToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles FileToolStripMenuItem.DropDownOpening
		' GetStack returns a fresh copy, here and again in each Mru click handler. Slot i shows
		' index i of Stack.ToArray, which returns items in pop order, newest first.
		Dim st As Stack(Of String) = UserSettings.Mru.GetStack(DocumentContext.Filename)

		' There are exactly four fixed MRU slots. Entries past the fourth are never shown.
		For i As Integer = 0 To 3
			Dim item As ToolStripMenuItem

			Select Case i
				Case 0
					item = Mru1ToolStripMenuItem
				Case 1
					item = Mru2ToolStripMenuItem
				Case 2
					item = Mru3ToolStripMenuItem
				Case 3
					item = Mru4ToolStripMenuItem
			End Select

			' Slots beyond the stack's size are hidden. Whether slot 0 is shown decides the
			' separator, so an empty list hides it. With two entries, slots 0 and 1 show and slots
			' 2 and 3 hide.
			If i > st.Count - 1 Then
				If i = 0 Then
					MruToolStripSeparator.Visible = False
				End If
				item.Visible = False
			Else
				If i = 0 Then
					MruToolStripSeparator.Visible = True
				End If
				item.Visible = True
				' The leading "&" makes the slot number the access key, so the text reads "&1
				' name". `GetName` keeps only the file name, without its folder.
				item.Text = "&" + (i + 1).ToString() + " " + My.Computer.FileSystem.GetName(st.ToArray()(i))
			End If
		Next

		st = Nothing
	End Sub

	Private Sub Mru1ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Mru1ToolStripMenuItem.Click
		If Not CanClose() Then Return
		' Each click rebuilds the stack and takes a fixed index, so slot n opens the entry the
		' menu showed only if the MRU list has not changed between opening the menu and the click.
		DocumentContext.OpenDocument(UserSettings.Mru.GetStack(DocumentContext.Filename).ToArray()(0), "Desktop")
	End Sub

	Private Sub Mru2ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Mru2ToolStripMenuItem.Click
		If Not CanClose() Then Return
		DocumentContext.OpenDocument(UserSettings.Mru.GetStack(DocumentContext.Filename).ToArray()(1), "Desktop")
	End Sub

	Private Sub Mru3ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Mru3ToolStripMenuItem.Click
		If Not CanClose() Then Return
		DocumentContext.OpenDocument(UserSettings.Mru.GetStack(DocumentContext.Filename).ToArray()(2), "Desktop")
	End Sub

	Private Sub Mru4ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Mru4ToolStripMenuItem.Click
		If Not CanClose() Then Return
		DocumentContext.OpenDocument(UserSettings.Mru.GetStack(DocumentContext.Filename).ToArray()(3), "Desktop")
	End Sub

	Private Sub PrintToolStripMenuItem_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.DropDownClosed
		' Turns the item back on once the menu closes, matching the state it had before the menu
		' was opened.
		PrintCurrentItemToolStripMenuItem.Enabled = True
	End Sub

	Private Sub PrintToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.DropDownOpening
		' All three settings come from the outline `GetBestOutline` returns. The item is enabled
		' by that outline's print command, titled with its current item, and shown only when an
		' item is selected. The separator is shown or hidden along with it.
		PrintCurrentItemToolStripMenuItem.Enabled = GetBestOutline().Commands.Item(CommandId_Print).Enabled()
		PrintCurrentItemToolStripMenuItem.Text = GetBestOutline().GetCurrentItemTitle()
		PrintCurrentItemToolStripMenuItem.Visible = GetBestOutline().IsItemSelected()
		PrintToolStripSeparator.Visible = PrintCurrentItemToolStripMenuItem.Visible
	End Sub

	Private Sub PrintCurrentItemToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PrintCurrentItemToolStripMenuItem.Click
		Save_CurrentView()
		' Printing the current item goes through the outline's own print command. Printing the
		' whole document (below) goes through `_Commands`.
		GetBestOutline().Commands.Item(CommandId_Print).Execute()
	End Sub

	Private Sub PrintDocumentToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PrintDocumentToolStripMenuItem.Click, PrintToolStripButton.Click
		_Commands.Item(CommandId_Print).Execute()
	End Sub

	Private Sub PrintPreviewToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PrintPreviewToolStripMenuItem.Click, PrintPreviewToolStripButton.Click
		_Commands.Item(CommandId_PrintPreview).Execute()
	End Sub

	Private Sub FindToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FindToolStripMenuItem.Click
		_Commands.Item(CommandId_Find).Execute()
	End Sub

	Private Sub ReplaceToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReplaceToolStripMenuItem.Click
		_Commands.Item(CommandId_Replace).Execute()
	End Sub

	Private Sub DeleteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
		' Edit actions are looked up by string key on whatever component is current, so the same
		' menu works for any component that offers these keys.
		CurrentComponent.Commands("delete").Execute()
	End Sub

	Private Sub EditToolStripMenuItem_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.DropDownClosed
		' Sets back to enabled every item the opening handler may have disabled, including
		' Properties and Notes.
		SelectAllToolStripMenuItem.Enabled = True
		DeleteToolStripMenuItem.Enabled = True
		RenameToolStripMenuItem.Enabled = True
		PromoteToolStripMenuItem.Enabled = True
		DemoteToolStripMenuItem.Enabled = True
		MoveUpToolStripMenuItem.Enabled = True
		MoveDownToolStripMenuItem.Enabled = True
		CutToolStripMenuItem.Enabled = True
		CopyToolStripMenuItem.Enabled = True
		PasteToolStripMenuItem.Enabled = True
		PasteSpecialToolStripMenuItem.Enabled = True
		UndoToolStripMenuItem.Enabled = True
		RedoToolStripMenuItem.Enabled = True

		PropertiesToolStripMenuItem.Enabled = True
		NotesToolStripMenuItem.Enabled = True

	End Sub

	Private Sub EditToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.DropDownOpening
		' Each item is enabled by the same key its click handler runs, so a key changed in one
		' place must change in the other.
		SelectAllToolStripMenuItem.Enabled = CurrentComponent.Commands("selectAll").Enabled()
		DeleteToolStripMenuItem.Enabled = CurrentComponent.Commands("delete").Enabled()
		RenameToolStripMenuItem.Enabled = CurrentComponent.Commands("rename").Enabled()
		PromoteToolStripMenuItem.Enabled = CurrentComponent.Commands("promote").Enabled()
		DemoteToolStripMenuItem.Enabled = CurrentComponent.Commands("demote").Enabled()
		MoveUpToolStripMenuItem.Enabled = CurrentComponent.Commands("moveUp").Enabled()
		MoveDownToolStripMenuItem.Enabled = CurrentComponent.Commands("moveDown").Enabled()
		CutToolStripMenuItem.Enabled = CurrentComponent.Commands("cut").Enabled()
		CopyToolStripMenuItem.Enabled = CurrentComponent.Commands("copy").Enabled()
		PasteToolStripMenuItem.Enabled = CurrentComponent.Commands("paste").Enabled()
		PasteSpecialToolStripMenuItem.Enabled = CurrentComponent.Commands("pasteSpecial").Enabled()
		UndoToolStripMenuItem.Enabled = CurrentComponent.Commands("undo").Enabled()
		RedoToolStripMenuItem.Enabled = CurrentComponent.Commands("redo").Enabled()
		' Properties and Notes are not component commands. They are asked of
		' `AllItems.Everything`.
		PropertiesToolStripMenuItem.Enabled = AllItems.Everything.CanDoProperties()
		NotesToolStripMenuItem.Enabled = AllItems.Everything.CanDoNotes()
	End Sub

	Private Sub RenameToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RenameToolStripMenuItem.Click
		CurrentComponent.Commands("rename").Execute()
	End Sub

	Private Sub SelectAllToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelectAllToolStripMenuItem.Click
		CurrentComponent.Commands("selectAll").Execute()
	End Sub

	Private Sub PromoteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PromoteToolStripMenuItem.Click
		CurrentComponent.Commands("promote").Execute()
	End Sub

	Private Sub DemoteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DemoteToolStripMenuItem.Click
		CurrentComponent.Commands("demote").Execute()
	End Sub

	Private Sub MoveDownToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MoveDownToolStripMenuItem.Click
		CurrentComponent.Commands("moveDown").Execute()
	End Sub

	Private Sub MoveUpToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MoveUpToolStripMenuItem.Click
		CurrentComponent.Commands("moveUp").Execute()
	End Sub

	Private Sub CutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CutToolStripMenuItem.Click
		CurrentComponent.Commands("cut").Execute()
	End Sub

	Private Sub CopyToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CopyToolStripMenuItem.Click
		CurrentComponent.Commands("copy").Execute()
	End Sub

	Private Sub PasteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PasteToolStripMenuItem.Click
		CurrentComponent.Commands("paste").Execute()
	End Sub

	Private Sub PasteSpecialToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PasteSpecialToolStripMenuItem.Click
		CurrentComponent.Commands("pasteSpecial").Execute()
	End Sub

	Private Sub UndoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UndoToolStripMenuItem.Click
		CurrentComponent.Commands("undo").Execute()
	End Sub

	Private Sub RedoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RedoToolStripMenuItem.Click
		CurrentComponent.Commands("redo").Execute()
	End Sub

	Private Sub PropertiesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PropertiesToolStripMenuItem.Click
		AllItems.Everything.DoProperties()
	End Sub

	Private Sub NotesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NotesToolStripMenuItem.Click
		AllItems.Everything.DoNotes()
	End Sub

	Private Sub InsertItem_Click(ByVal sender As Object, ByVal e As EventArgs)
		' Has no `Handles` clause. The clicked item's `Name` is the key into `DataTypes`, and the
		' matching `DataType` is passed to the active outline's insert command.
		Dim newItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
		GetActiveOutline.Commands("insert").Execute(Application.Product.DataItemInfo.DataTypes(newItem.Name))
		newItem = Nothing
	End Sub

	Private Sub InsertToolStripMenuItem_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsertToolStripMenuItem.DropDownClosed
		Dim dt As DataType
		With InsertToolStripMenuItem.DropDownItems
			' Only insertable data types have entries. `Item(dt.Id)` finds the entry by its
			' `Name`, so every insertable type needs an entry named with its `Id`, or `Item`
			' returns Nothing.
			For Each dt In Application.Product.DataItemInfo.DataTypes
				If dt.CanBeInserted Then
					.Item(dt.Id).Enabled = True
				End If
			Next
		End With
	End Sub

	Private Sub InsertToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsertToolStripMenuItem.DropDownOpening
		Dim activeOutline As Renvetro.Views.IView = GetActiveOutline()
		Dim dt As DataType
		With InsertToolStripMenuItem.DropDownItems
			For Each dt In Application.Product.DataItemInfo.DataTypes
				If dt.CanBeInserted Then
					' Each type is enabled only when there is an active outline and its insert
					' command accepts that type. `AndAlso` keeps `Commands` from being read on
					' Nothing.
					.Item(dt.Id).Enabled = (activeOutline IsNot Nothing AndAlso activeOutline.Commands("insert").Enabled(dt))
				End If
			Next
		End With
	End Sub

	Private Sub OutlineToolStripButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutlineToolStripButton.CheckedChanged
		' Checked shows the outline pane (Panel2), and unchecked collapses it.
		SplitContainer2.Panel2Collapsed = Not OutlineToolStripButton.Checked
	End Sub

	Private Sub Outline_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitContainer2.VisibleChanged
		' Brings the button and the menu item back in line with the pane. Showing the outline also
		' ends full-screen mode.
		OutlineToolStripButton.Checked = Not SplitContainer2.Panel2Collapsed
		OutlineToolStripMenuItem.Checked = Not SplitContainer2.Panel2Collapsed
		If Not SplitContainer2.Panel2Collapsed Then
			FullScreen = False
		End If
	End Sub

	Private Sub OutlineToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OutlineToolStripMenuItem.Click
		' Reads the item's `Checked` state as it stands when the click is handled.
		SplitContainer2.Panel2Collapsed = Not OutlineToolStripMenuItem.Checked
	End Sub

	Private Sub TasksToolStripButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TasksToolStripButton.CheckedChanged
		' The tasks pane is Panel1 of `SplitContainer1`. Both the button and the menu item drive
		' it the same way.
		SplitContainer1.Panel1Collapsed = Not TasksToolStripButton.Checked
	End Sub

	Private Sub TasksToolStripMenuItem_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TasksToolStripMenuItem.CheckedChanged
		SplitContainer1.Panel1Collapsed = Not TasksToolStripMenuItem.Checked
	End Sub

	Private Sub WizardBar_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitContainer1.VisibleChanged
		' Brings both controls back in line with the tasks pane. Showing the pane ends full-screen
		' mode.
		TasksToolStripMenuItem.Checked = Not SplitContainer1.Panel1Collapsed
		TasksToolStripButton.Checked = Not SplitContainer1.Panel1Collapsed
		If Not SplitContainer1.Panel1Collapsed Then
			FullScreen = False
		End If
	End Sub

	Private Sub ButtonBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BackToolStripButton.Click, BackToolStripMenuItem.Click
		' The view is saved before the wizard's back or next event is raised, so edits are kept
		' when the page changes.
		Save_CurrentView()
		RaiseEvent OnBack(Me, EventArgs.Empty)
	End Sub

	Private Sub ButtonNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NextToolStripButton.Click, NextToolStripMenuItem.Click
		Save_CurrentView()
		RaiseEvent OnNext(Me, EventArgs.Empty)
	End Sub

	Private Sub ViewGroupToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs)
		' Has no `Handles` clause. The parent item's `Name` is the key into `DataGroups`, and the
		' sub-menu is rebuilt every time it opens.
		Dim parentItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
		AddViewGroupItems(parentItem, Application.Product.DataItemInfo.DataGroups(parentItem.Name))
	End Sub

	Private Sub AddViewGroupItems(ByVal GroupMenuItem As ToolStripMenuItem, ByVal DataGroup As DataGroup)
		With GroupMenuItem.DropDownItems
			' Clearing first keeps entries from piling up across openings.
			.Clear()
			' Only the nodes the filter keeps from the group's outline-node collection become
			' entries.
			Dim filter As New FilterOutlineNodes(DocumentContext.CurrentDocument.OutlineNodesCollections(DataGroup.Id))
			For Each node As IOutlineNode In filter.OutlineNodes
				Dim viewitem As New ViewMenuItem(node)
				' Ticks the entry whose `LongID` matches the page currently navigated to.
				viewitem.Checked = node.LongID = NavigationController.CurrentId
				' `NavigateEvent` is the delegate behind this class's `Navigate` event. The entry
				' is bound to the subscribers present when the menu opens.
				AddHandler viewitem.Navigate, NavigateEvent
				.Add(viewitem)
			Next
		End With
	End Sub

	Private Sub FullScreenToolStripMenuItem_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FullScreenToolStripMenuItem.CheckedChanged
		' The menu item and the toolbar button both set `ForceFullScreen` from their own checked
		' state.
		ForceFullScreen = FullScreenToolStripMenuItem.Checked
	End Sub

	Private Sub FullScreenToolStripButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FullScreenToolStripButton.CheckedChanged
		ForceFullScreen = FullScreenToolStripButton.Checked
	End Sub

	Private Sub ReportsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportsToolStripMenuItem.Click, ReportsToolStripButton.Click
		Application.Reports()
	End Sub

	Private Sub DesktopToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DesktopToolStripMenuItem.Click
		Application.DesktopOptions()
	End Sub

	Private Sub TemplatesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TemplatesToolStripMenuItem.Click
		Application.ManageTemplates()
	End Sub

	Private Sub PrintingToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintingToolStripMenuItem.Click
		_Commands.Item(CommandId_PrintOptions).Execute()
	End Sub

	''' <summary>
	''' The options of the item shown, as its data group's "settings" command gives them.
	''' </summary>
	Private Sub ItemOptionsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ItemOptionsToolStripMenuItem.Click
		' Passes the current item, so the settings command can act on the item shown.
		_Commands.Item(CommandId_Settings).Execute(CurrentItem)
	End Sub

	Private Sub ToolStripButtonReview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReviewToolStripButton.Click, ReviewToolStripMenuItem.Click
		_Commands.Item(CommandId_Review).Execute()
	End Sub

	Private Sub ResourcesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ResourcesToolStripMenuItem.Click, ResourcesToolStripButton.Click
		Application.ShowResources()
	End Sub

	Private Sub RegisterToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RegisterToolStripMenuItem.Click
		Application.Register()
	End Sub

	Private Sub UpdatesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UpdatesToolStripMenuItem.Click
		Application.Updater()
	End Sub

	Private Sub SpellcheckToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpellcheckToolStripMenuItem.Click
		_Commands.Item(CommandId_Spellcheck).Execute()
	End Sub

	Private Sub ThesaurusToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ThesaurusToolStripMenuItem.Click
		_Commands.Item(CommandId_Thesaurus).Execute()
	End Sub

	Private Sub ToolsToolStripMenuItem_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolsToolStripMenuItem.DropDownClosed
		ThesaurusToolStripMenuItem.Enabled = True
		ItemOptionsToolStripMenuItem.Enabled = True
	End Sub

	Private Sub ToolsToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolsToolStripMenuItem.DropDownOpening
		ThesaurusToolStripMenuItem.Enabled = _Commands.Item(CommandId_Thesaurus).Enabled()
		' `Contains` is checked first because `_Commands` may have no settings command. `AndAlso`
		' then keeps `Item` from being called for a missing id.
		ItemOptionsToolStripMenuItem.Enabled = _Commands.Contains(CommandId_Settings) AndAlso _Commands.Item(CommandId_Settings).Enabled(CurrentItem)
	End Sub

	Private Sub UpgradeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UpgradeToolStripMenuItem.Click
		Save_CurrentView()
		Application.Upgrade()
	End Sub

	Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AboutToolStripMenuItem.Click
		Application.About()
	End Sub

	Private Sub Help_ContentsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Help_ContentsToolStripMenuItem.Click
		Application.Product.HelpSystem.ShowContents(Me)
	End Sub

	Private Sub Help_IndexToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Help_IndexToolStripMenuItem.Click
		Application.Product.HelpSystem.ShowIndex(Me)
	End Sub

	Private Sub Help_SearchToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Help_SearchToolStripMenuItem.Click
		Application.Product.HelpSystem.ShowFind(Me)
	End Sub

	Private Sub SuggestionTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles SuggestionTimer.Tick
		' Each tick flips the Next button's checked state, so it flashes once per timer interval
		' while the timer runs.
		NextToolStripButton.Checked = Not NextToolStripButton.Checked
	End Sub

	Public ReadOnly Property CurrentView() As Object Implements IDesktop.CurrentView
		Get
			Return Me._CurrentView
		End Get
	End Property

	Private Sub Desktop_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
		' The topic is logged under "F1" before it is shown. A Nothing or empty topic falls back
		' to the help contents.
		Dim HelpTopic As String = GetF1HelpTopic()
		Application.CdiLogger.AddEntry("F1", HelpTopic)
		RunHelp(HelpTopic)
	End Sub

	Private Function GetF1HelpTopic() As String
		Dim Page As IPage = GetPage()
		If (Page IsNot Nothing) Then
			Return Page.HelpTopic
		End If
		' Nothing when no page is shown, which leads `RunHelp` to open the contents.
		Return Nothing
	End Function

	Private Sub ContextHelpToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Help_ContextToolStripMenuItem.Click
		' Passes Nothing as the help arguments, which the handler does not read.
		Desktop_HelpRequested(sender, Nothing)
	End Sub

	Private Sub RunHelp(ByVal HelpTopic As String)
		If String.IsNullOrEmpty(HelpTopic) Then
			Application.Product.HelpSystem.ShowContents(Me)
		Else
			Application.Product.HelpSystem.ShowTopic(HelpTopic, Me)
		End If
	End Sub

	Private Sub WizardView_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles WizardView.Resize
		SetMaxTitleWidth()
	End Sub

	''' <summary>
	''' The view keeps the panel's margins. Under Mono a font change scales the view before its
	''' panel, which leaves the view's anchors past the panel's edges.
	''' </summary>
	Private Sub MainPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainPanel.Resize
		' The width leaves 1 pixel at the right and the height leaves 6 at the bottom. `Math.Max`
		' keeps both at 0 or more. For a client area of 800×600 and a view at Left 10, Top 20, the
		' size is 789×574.
		WizardView.Size = New Size(Math.Max(MainPanel.ClientSize.Width - 1 - WizardView.Left, 0), Math.Max(MainPanel.ClientSize.Height - 6 - WizardView.Top, 0))
	End Sub

	Private Sub Desktop_LocationChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.LocationChanged
		' Only a normal-state move is stored, and only after loading, so maximized or minimized
		' positions and startup moves do not replace the restore location.
		If (Me.Loaded = True) AndAlso (WindowState = FormWindowState.Normal) Then
			My.Settings.Location = Location
		End If
	End Sub

	Private Sub Desktop_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SizeChanged
		' The same rule as for location: only the normal-state size is stored, so the window
		' reopens at its restored size.
		If (Me.Loaded = True) AndAlso (WindowState = FormWindowState.Normal) Then
			My.Settings.Size = Size
		End If
	End Sub

	Private Sub _DocumentContext_BeforeSave(ByVal sender As Object, ByVal e As Renvetro.Document.DocumentLoadEventArgs) Handles _DocumentContext.BeforeSave
		' Just before each save, the current navigation id and title are written to the "PlanInfo"
		' setting group, so the saved file records the page the user was on.
		_DocumentContext.CurrentDocument.ContentModel.Data.SettingGroups.Item("PlanInfo").Add("CurrentId", NavigationController.CurrentId)
		_DocumentContext.CurrentDocument.ContentModel.Data.SettingGroups.Item("PlanInfo").Add("CurrentTitle", NavigationController.CurrentTitle)
	End Sub

#End Region 'CommandBars

End Class
