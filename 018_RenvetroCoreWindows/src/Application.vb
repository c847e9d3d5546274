' Runs a desktop planning program around a single DocumentContext that it takes from a
' DocumentObserver. The constructor sets the UI culture, loads user settings, creates the backup
' folder and checks for a corrupt configuration file. It then creates the CdiHelper with a user id
' that is kept across runs. Startup must come next, after CreateDesktopPointer is assigned: it
' handles first-run and update prompts and activation, builds the desktop, and opens a document
' from a restart file, the command line, a crash backup or the startup dialog. The menu commands
' act on DocumentContext.CurrentDocument with Desktop as owner, and the context's events drive
' progress display, the MRU list, automatic backups and session logging.
Imports Renvetro.Cdi
Imports Renvetro.Core
Imports Renvetro.Views
Imports Renvetro.Core.Activation
Imports Renvetro.Core.Print
Imports Renvetro.Core.Review
Imports Renvetro.Core.Export
Imports Renvetro.Core.Import
Imports Renvetro.Core.TemplateCreator
Imports Renvetro.Core.HelpSystem
Imports Renvetro.Core.Registration
Imports Renvetro.Core.DocumentSetup
Imports Renvetro.Core.AppResources
Imports Renvetro.Core.SampleBrowser
Imports Renvetro.Core.SecurePlan
Imports Renvetro.Core.Reports
Imports Renvetro.Data
Imports Renvetro.Document
Imports Renvetro.Downloads
Imports Renvetro.Fact
Imports Renvetro.Updates
Imports Renvetro.Editions
Imports System.IO
Imports System.ComponentModel
Imports System.Configuration

Public Class Application
    
    ''' <summary>
    ''' Set once by the constructor; it supplies the services, templates, file extension and family
    ''' name that the methods below use.
    ''' </summary>
    Public Product As IProduct
    ''' <summary>
    ''' Assigned in Startup only after activation succeeds, and set back to Nothing if no document
    ''' gets opened, so commands that pass it as a dialog owner may pass Nothing.
    ''' </summary>
    Public Desktop As IDesktop
    Public CreateDesktopPointer As CreateDesktopDelegate ' this delegate returns an IDesktop instance
    ''' <summary>
    ''' Created by Startup after activation; OnClose and Close write entries to it.
    ''' </summary>
    Public CdiLogger As CdiLogger

    ''' <summary>
    ''' Taken from the DocumentObserver, so the events handled here come from the same context the
    ''' observer watches.
    ''' </summary>
    Private WithEvents DocumentContext As DocumentContext
    Private WithEvents DocumentObserver As DocumentObserver
    Private WithEvents UserTemplates As Templates
    Private WithEvents UserSettings As UserSettings
    ''' <summary>
    ''' Filled either by the update prompt in AskDefaultSettings or by the automatic update check in
    ''' Startup, and handed to the update window in Updater.
    ''' </summary>
    Private UpdateInfo As Server_Updates.UpdateResult
    ''' <summary>
    ''' Stays Nothing when the constructor returns early on a corrupt configuration; Startup checks
    ''' for this.
    ''' </summary>
    Private CdiHelper As CdiHelper
    ''' <summary>
    ''' Used by GetDocumentTitle when the plan's title setting has no value.
    ''' </summary>
    Private Const DefaultTitle As String = "My Document"
    ''' <summary>
    ''' Saves the open plan to a temp file named with a new GUID and the product's extension, then
    ''' records that path in RestartFile. On the next run Startup opens it before anything else,
    ''' clears the setting and deletes the file. When no document is open, nothing is recorded.
    ''' </summary>
    Public Sub RegisterForRestart()          
        If DocumentContext Is Nothing OrElse DocumentContext.CurrentDocument Is Nothing Then Return
        Dim Filename As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, Guid.NewGuid.ToString + "." + Product.Properties.DocumentExtension)
        DocumentContext.SaveTo(Filename)
        My.Settings.RestartFile = Filename
        My.Settings.Save()
    End Sub
    Public Function GetDocumentTitle() As String
        ' Reads PlanSettings/Title from the open document, so a document must be open. Only a
        ' Nothing value is replaced by the default.
        Dim Title As String = DocumentContext.CurrentDocument.ContentModel.Data.SettingGroups("PlanSettings")("Title").Value
        Return If(Title Is Nothing, DefaultTitle, Title)
    End Function            
    
    Public Sub Print()
        ' Print, PrintPreview and Review each hand the current document to a product service, with
        ' the desktop as owner window.
        Product.Printer.Print(DocumentContext.CurrentDocument, Desktop, Nothing, True)
    End Sub

    public Sub PrintPreview()
        Product.Printer.Preview(DocumentContext.CurrentDocument, Desktop, Nothing)
    End Sub

    Public Sub Review()
        Product.Review.Go(DocumentContext.CurrentDocument, Desktop)
    End Sub

    ''' <summary>
    ''' Tick runs a silent backup. Interval and Enabled are set in Startup from UserSettings and
    ''' kept up to date by UserSettings_PropertyChanged.
    ''' </summary>
    Private WithEvents BackupTimer As New Timer
    Private ReadOnly Property BackupPath() As String
        Get 
            ' Per-user folder under the application data folder, for example
            ' <AppData>\<Family>\Backups. The constructor creates it, and Restore lists it.
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Product.Properties.Family + "\Backups")
        End Get
    End Property

    ''' <summary>
    ''' Guards against nested backups. MessageBox.Show runs a message loop, so a timer Tick can
    ''' arrive while a backup message is still on screen.
    ''' </summary>
    Dim InBackup As Boolean = False
    Public Sub Backup()
        Backup(False)
    End Sub
    ''' <summary>
    ''' Writes a copy of the open plan to BackupPath under GetDefaultFilename, so each backup of the
    ''' same plan overwrites the previous one. On success it records the file and this process id.
    ''' On the next start, Startup treats a recorded file whose process is gone as an unclean exit
    ''' and offers recovery. OnClose clears both values.
    ''' </summary>
    Public Sub Backup(silent As Boolean)
        If InBackup Then Exit Sub

        ' we still want to back up even if it's the same file, so
        ' remove the event handler
        Try
            InBackup = True
            If DocumentContext.CurrentDocument IsNot Nothing Then
                Dim filename As String = Path.Combine(BackupPath, GetDefaultFilename)
                RemoveHandler DocumentContext.AfterSave, AddressOf DocumentContext_AfterSave
                Try
                    ' When SaveTo returns False, nothing is recorded and no message appears,
                    ' whether or not the call is silent.
                    If DocumentContext.SaveTo(filename) Then
                        My.Settings.OpenFile = filename
                        My.Settings.OpenProcessId = Process.GetCurrentProcess.Id
                        My.Settings.Save()

                        ' show the user if necessary
                        If Not silent Then
                            MessageBox.Show("Your file has been successfully backed up.", _
                                            "Backup", _
                                            MessageBoxButtons.OK, _
                                            MessageBoxIcon.Information)
                        End If
                    End If
                Finally
                    ' Put back in Finally, so an exception from SaveTo does not leave saves
                    ' without their automatic backup.
                    AddHandler DocumentContext.AfterSave, AddressOf DocumentContext_AfterSave
                End Try
            End If
        Catch ex As Exception
            ' An automatic (silent) backup that fails does not interrupt the user.
            If Not silent Then
                MessageBox.Show("Your file could not be backed up." & vbNewLine & ex.Message,
                                "Backup",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation)
            End If
        Finally
            ' Cleared in Finally, so a failed backup does not block later ones.
            InBackup = False
        End Try
    End Sub
    ''' <summary>
    ''' Strips every character that is invalid in a file name, for example "Q1/Q2: East" becomes
    ''' "Q1Q2 East". Nothing or an empty string is returned unchanged.
    ''' </summary>
    Private shared Function SanitizeFilename(ByVal Filename As String) As String
        If String.IsNullOrEmpty(Filename) Then Return Filename 
        For Each c As Char In Path.GetInvalidFileNameChars
            Filename = Filename.Replace(c, String.Empty)
        Next
        Return Filename
    End Function 
    ''' <summary>
    ''' A plan that has never been saved is named from its sanitized title plus the product
    ''' extension. A saved plan keeps the name part of its path, for example C:\Plans\north.ext
    ''' gives north.ext. Backup, SecurePlan and SendEmail all use this name.
    ''' </summary>
    Public Function GetDefaultFilename() As String
        ' we are using the title as the filename
        If String.IsNullOrEmpty(DocumentContext.Filename) Then
            Return SanitizeFilename(GetDocumentTitle()) & "." & Product.Properties.DocumentExtension
        Else
            Return My.Computer.FileSystem.GetName(DocumentContext.Filename)
        End If
    End Function 
    Private Sub BackupTimer_Tick(sender As Object, e As EventArgs) Handles BackupTimer.Tick
        Backup(True)
    End Sub

    Public Sub Restore()
        ' The handler is attached only while the modal window is open and removed once it closes.
        Dim window As New RestoreWindow()
        AddHandler window.Restore, AddressOf RestoreWindow_Restore
        window.FileIcon = Product.Icon
        window.RestorePath = BackupPath
        window.ShowDialog(Desktop)
        RemoveHandler window.Restore, AddressOf RestoreWindow_Restore
    End Sub
    Private Sub RestoreWindow_Restore(ByVal sender As Object, ByVal e As RestoreWindow.RestoreEventArgs)
        ' Cancel tells the restore window whether opening the chosen backup failed.
        e.Cancel = Not DocumentContext.OpenDocumentFrom(e.Filename, "Restore")
        ' The restored plan is opened without a file name and is held in no plan file, so it counts
        ' as unsaved: closing it (Exit, Open, New, a recent file) asks to save it first.
        If Not e.Cancel Then DocumentContext.CurrentDocument.IsDirty = True
    End Sub

    Public Sub SecurePlan() 
        ' Passes the current document and its default file name to the product's secure-plan
        ' service.
        With Product.SecurePlan
            .Document = DocumentContext.CurrentDocument
            .Filename = GetDefaultFilename()
            .Go(Desktop)
        End With
    End Sub

    ''' <summary>
    ''' Resolves the view for a navigation. A string view is looked up by name, a missing view is
    ''' looked up by the event's Key, and any other object is left as it is.
    ''' </summary>
    Public Sub Navigating(ByVal sender As Object, ByVal e As Views.NavigationEventArgs)
        If e.View IsNot Nothing Then
            If TypeOf e.View Is String Then
                e.View = Product.GetView(DirectCast(e.View, String))
            End If
        Else
            e.View = Product.GetView(e.Key)
        End If
    End Sub

    ''' <summary>
    ''' The order matters. The culture is changed before any UI is created, and the document context
    ''' comes from the observer so both share one context. CdiHelper is created last, so an early
    ''' Return leaves it Nothing.
    ''' </summary>
    Public Sub New(ByVal Product As IProduct)
        Me.Product = Product
        My.Application.ChangeUICulture(Product.Properties.Culture)
        UserSettings = new UserSettings()
        DocumentObserver = New DocumentObserver(New DocumentContext, Product)
        ' This progress UI is the one that DocumentObserver_BeforeConversion updates; it is
        ' separate from the Progress field below.
        DocumentObserver.ProgressUI = New Progress2
        DocumentContext = DocumentObserver.DocumentContext

        ' ensure that the required directories exist
        If Not My.Computer.FileSystem.DirectoryExists(BackupPath) Then
            My.Computer.FileSystem.CreateDirectory(BackupPath)
        End If

        ' check for a corrupt configuration file
        Try
            ' Reading RanOnce is the first access to My.Settings, which loads the user
            ' configuration file. A corrupt file raises ConfigurationException here.
            Dim RanOnce As Boolean = My.Settings.RanOnce
        Catch ex As ConfigurationException
            If ex.InnerException IsNot Nothing Then
                ' The inner exception names the configuration file that failed to load. Deleting
                ' it lets the next run start from default settings.
                Dim filename As String = DirectCast(ex.InnerException, ConfigurationException).Filename
                If My.Computer.FileSystem.FileExists(filename) Then
                    Try
                        My.Computer.FileSystem.DeleteFile(filename)
                        MessageBox.Show("A corrupt configuration file was found and has been repaired. Please restart the application.",
                            "Error running application",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation)
                    Catch ex2 As Exception
                        MessageBox.Show("A corrupt configuration file was found at:" & vbNewLine &
                            filename & vbNewLine & "This file needs to be deleted before the appliation " &
                            "can run. Please contact your system administrator.",
                            "Error running application",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation)
                    End Try
                Else
                    MessageBox.Show("A corrupt configuration file was found at:" & vbNewLine &
                        filename & vbNewLine & "This file needs to be deleted before the appliation " &
                        "can run. Please contact your system administrator.",
                        "Error running application",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("A corrupt configuration file was found and needs to be deleted before the appliation " &
                    "can run. Please contact your system administrator.",
                    "Error running application",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Exclamation)
            End If
            ' Ends construction without a CdiHelper. Startup sees that and does nothing.
            Return

        End Try

        ' create the cdi object
        CdiHelper = New CdiHelper
        With CdiHelper
            .ProductId = Product.SerialNumber.ProductCode
            .UserId = My.Settings.UserId
            ' Guid.Empty means no id was ever stored, so a new id is generated once and saved, and
            ' later runs reuse it.
            If CdiHelper.UserId = Guid.Empty Then
                CdiHelper.UserId = Guid.NewGuid
                My.Settings.UserId = CdiHelper.UserId
                My.Settings.Save()
            End If
        End With
    End Sub
    
    ''' <summary>
    ''' Returns False when startup should stop: either an update download was accepted and the
    ''' program must close to install it, or the first-run dialog was not confirmed. The update
    ''' prompt appears while PromptForUpdate is set. The first-run dialog appears until OK sets
    ''' RanOnce, so cancelling brings it back on the next launch.
    ''' </summary>
    Public Function AskDefaultSettings() As Boolean
        If My.Settings.PromptForUpdate Then
            Dim UpdateBox As New ProactiveWebupdate()
            UpdateBox.Icon = Product.Icon
            If UpdateBox.ShowDialog = DialogResult.OK Then
                UpdateInfo = UpdateHelper.GetUpdateInfo(False, Product.SerialNumber.SerialNumber, Product.Properties.Product, Product.Version)
                ' A Nothing result from the update check produces no message and is treated as
                ' declining.
                If UpdateInfo IsNot Nothing Then
                    If UpdateInfo.Available Then
                        Dim window As New DownloadWindow()
                        If window.DownloadAndShow(UpdateInfo.Url, Nothing, Nothing) = DialogResult.OK Then
                            Return False ' close the app so the update can be installed
                        End If
                    Else
                        MessageBox.Show("No updates are available at this time.", 
                        "Latest version installed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
            ' Runs whatever the dialog returned, so ticking "don't ask again" takes effect even
            ' when the update was declined.
            My.Settings.PromptForUpdate = Not UpdateBox.CheckBoxDontAskAgain.Checked
            My.Settings.Save()
        End If
        If Not My.Settings.RanOnce Then
            Dim Window As New InitializeApplication()
            Window.HelpSystem = Product.HelpSystem
            Window.UpdateEnabled = My.Settings.UpdateEnabled
            Window.CdiEnabled = My.Settings.CdiEnabled
            ' When called from Startup, Desktop has not been created yet, so the dialog has no
            ' owner.
            If Window.ShowDialog(Desktop) = DialogResult.OK Then
                My.Settings.UpdateEnabled = Window.UpdateEnabled
                My.Settings.CdiEnabled = Window.CdiEnabled
                My.Settings.RanOnce = True
                My.Settings.Save()
                Return True
            End If
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Steps in order: first-run and update prompts, automatic update check, upload of queued
    ''' sessions, then activation. If activation fails, Desktop stays Nothing and no session starts.
    ''' The document comes from the first source that opens one: restart file, command-line file,
    ''' crash backup, then the startup dialog. CreateFrom picks OpenDocumentFrom instead of
    ''' OpenDocument for the command-line file.
    ''' </summary>
    Public Sub Startup(Optional ByVal Filename As String = Nothing, Optional CreateFrom As Boolean = False)
        ' A corrupt configuration stopped the constructor before CdiHelper was created; the
        ' user was asked to restart.
        If CdiHelper Is Nothing Then Exit Sub
        If Not AskDefaultSettings() Then
            Exit Sub
        End If
        If My.Settings.UpdateEnabled Then
            UpdateInfo = UpdateHelper.RunUpdateIfAvailable(Product.SerialNumber.SerialNumber,
                                                           Product.Properties.Product,
                                                           Product.Version)
        End If
        If My.Settings.CdiEnabled Then
            ' Uploads earlier sessions before this run's session is started.
            CdiHelper.SendSessions()
        End If
        If Product.Activator.Go(Nothing) Then
            CdiLogger = CdiHelper.StartSession(Product.Version)
            CdiLogger.AddEntry("Start")
            ' The help pages visited are logged in this session too.
            If TypeOf Product.HelpSystem Is Renvetro.WebHelp.HelpWindowController Then CType(Product.HelpSystem, Renvetro.WebHelp.HelpWindowController).CdiLogger = CdiLogger

            ' CreateDesktopPointer must be assigned before Startup is called; it receives this
            ' Application.
            Desktop = CreateDesktopPointer(Me)
            Desktop.UserSettings = Me.UserSettings
            ' The setting is in minutes, so a value of 5 gives 5 * 1000 * 60 = 300000 ms.
            BackupTimer.Interval = Me.UserSettings.AutoBackupInterval * 1000 * 60
            BackupTimer.Enabled = Me.UserSettings.AutoBackup
            ' Assigning the WithEvents field connects the template register and unregister events
            ' to UserTemplates_TemplateAction.
            UserTemplates = Me.UserSettings.Templates
            ' Done before any of the opens below, so the desktop holds the context that will carry
            ' the document.
            Desktop.DocumentContext = DocumentContext

            Dim OpenedDocument As Boolean = False

            ' The restart file is cleared and deleted in Finally, whether the open succeeds, fails
            ' or throws, so a bad restart file is tried only once.
            Dim restart As String = My.settings.RestartFile
            If Not String.IsNullOrEmpty(restart) AndAlso My.Computer.FileSystem.FileExists(restart) Then
                Try
                    OpenedDocument = DocumentContext.OpenDocumentFrom(restart, "Restart")
                Finally
                    My.Settings.RestartFile = String.Empty
                    My.Settings.Save()
                    If My.Computer.FileSystem.FileExists(restart) Then
                        Try
                            My.Computer.FileSystem.DeleteFile(restart)
                        Catch ex As IO.IOException
                            ' maybe the file hasn't been closed yet. We'll just leave it since the system will delete it
                        End Try
                    End If
                End Try
            End If
            If Not OpenedDocument Then
                If Not String.IsNullOrEmpty(Filename) Then
                    If CreateFrom Then
                        OpenedDocument = DocumentContext.OpenDocumentFrom(Filename, "Commandline")
                    Else
                        OpenedDocument = DocumentContext.OpenDocument(Filename, "Commandline")
                    End If
                Else
                    ' OpenFile is written by Backup and cleared by OnClose. A value is left behind
                    ' only when an earlier run did not close its document, and the process check
                    ' skips this prompt while that run is still alive.
                    If Not String.IsNullOrEmpty(My.Settings.OpenFile) AndAlso Not IsAppRunning(My.Settings.OpenProcessId) Then
                        If MessageBox.Show("We detected that the file you had open last was not closed properly. Would you like to restore the backup of your file?",
                                           "Auto Recovery",
                                           MessageBoxButtons.YesNo,
                                           MessageBoxIcon.Warning) = DialogResult.Yes Then
                            ' attempt to open the file
                            If DocumentContext.OpenDocumentFrom(My.Settings.OpenFile, "AutoRestore") Then
                                OpenedDocument = True
                                ' clear out the settings so that the recovery process doesn't occur the next time through
                                My.Settings.OpenFile = Nothing
                                ' Nothing assigned to an Integer setting stores 0, the same value
                                ' OnClose writes.
                                My.Settings.OpenProcessId = Nothing
                                My.Settings.Save()
                            End If
                        End If
                    End If
                    If Not OpenedDocument Then
                        ' OpenDocument keeps showing the startup dialog until a document opens or
                        ' the user cancels.
                        Dim StartupChoice As EnumStartupChoice = OpenDocument()
                        Select StartupChoice
                            Case EnumStartupChoice.Cancel
                                OpenedDocument = False
                            Case EnumStartupChoice.SampleBrowser
                                ' Document setup is put off until the desktop is visible, because
                                ' the sample was opened before the desktop was shown.
                                Desktop.SetupDocumentWhenVisible = True
                                OpenedDocument = True
                            Case Else 'Existing or New
                                OpenedDocument = True
                        End Select
                    End If
                End If
            End If

            If OpenedDocument Then
                Desktop.Show()
            Else
                ' Nothing was opened, so the desktop is never shown and is dropped, as it is when
                ' activation fails.
                Desktop = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Whatever way the window closes, its update and session-log choices are copied back into the
    ''' settings and saved. Through the SendCdiLogs event the window can start an upload of queued
    ''' sessions.
    ''' </summary>
    Public Sub Updater()
        Dim window As New Renvetro.Updates.UpdateWindow()
        AddHandler window.SendCdiLogs, AddressOf SendCdiLogs
        window.CdiEnabled = My.Settings.CdiEnabled
        window.UpdateEnabled = My.Settings.UpdateEnabled
        window.SerialNumber = Product.SerialNumber.SerialNumber
        window.ProductId = Product.Properties.Product
        window.LastUse = DateTime.Now
        window.Version = Product.Version
        window.UpdateInfo = UpdateInfo
        window.ShowDialog(Desktop)
        RemoveHandler window.SendCdiLogs, AddressOf SendCdiLogs
        My.Settings.CdiEnabled = window.CdiEnabled
        My.Settings.UpdateEnabled = window.UpdateEnabled
        My.Settings.Save()
        window.Dispose()
    End Sub
    Private Sub SendCdiLogs(ByVal sender As Object, ByVal e As EventArgs)
        CdiHelper.SendSessions()
    End Sub
    ''' <summary>
    ''' Product templates come first, then the user's. Templates with the same name are all kept.
    ''' </summary>
    Public Function GetAllTemplates() As IList(Of Template)
        Dim Templates As New List(Of Template)
        For Each template As Template In Product.Templates
            Templates.Add(template)
        Next
        For Each template As Template In UserSettings.Templates
            Templates.Add(template)
        Next
        Return Templates
    End Function
    ''' <summary>
    ''' Shows the startup dialog and carries out the choice. If the open or create fails, it calls
    ''' itself to show the dialog again. It returns the choice that succeeded, or Cancel when the
    ''' dialog is dismissed. Finally detaches the sample handler at each level of the recursion.
    ''' </summary>
    Private Function OpenDocument() As EnumStartupChoice
        Dim Startup As IStartup = Product.Startup
        Startup.Templates = GetAllTemplates()
        Startup.MRU = UserSettings.MRU
        Try
            AddHandler Startup.OpenSample, AddressOf Startup_OpenSample
            If Startup.Go(Nothing) Then
                Select Case Startup.StartupChoice
                    Case EnumStartupChoice.NewDocument
                        If Not StartNewDocument(Startup.ChosenTemplate) Then
                            Return OpenDocument()
                        End If
                    Case EnumStartupChoice.ExistingDocument
                        If Not DocumentContext.OpenDocument(Startup.ExistingDocument, "Startup") Then
                            Return OpenDocument()
                        End If
                    Case EnumStartupChoice.SampleBrowser
                        If Not DocumentContext.OpenDocumentFrom(Startup.ExistingDocument, "SampleBrowser") Then
                            Return OpenDocument()
                        End If
                End Select
                Return Startup.StartupChoice
            End If
            Return EnumStartupChoice.Cancel
        Finally
            RemoveHandler Startup.OpenSample, AddressOf Startup_OpenSample
            Startup = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Opens the sample browser from inside the startup dialog, with import turned off. The chosen
    ''' file goes back in e.Filename. The event is cancelled when the viewer check fails or the user
    ''' picks anything other than opening a sample.
    ''' </summary>
    Private Sub Startup_OpenSample(sender As Object, e As OpenSampleEventArgs)
        If AcrobatHelper.CheckForAcrobat(sender, UserSettings.AcrobatWarning) Then
            Dim SampleBrowser As ISampleBrowser = Product.SampleBrowser
            SampleBrowser.AllowImport = False
            SampleBrowser.AllowOpen = True
            Dim SampleBrowserAction As SampleBrowserAction = SampleBrowser.Go(sender, Nothing)
            SampleBrowser = Nothing
            If SampleBrowserAction.Action = EnumAction.OpenDocument Then
                e.Filename = SampleBrowserAction.Filename
                e.cancel = False
            Else
                e.Cancel = True
            End If
        Else
            e.Cancel = True
        End If
    End Sub
    Private Sub DocumentContext_AfterSave(ByVal sender As Object, ByVal e As EventArgs) Handles DocumentContext.AfterSave
        ' Makes a silent backup after each save while auto backup is on. Backup detaches this
        ' handler during its own save.
        If UserSettings.AutoBackup Then Backup(True)
    End Sub
    Private Sub DocumentContext_FilenameChanged(sender As Object, e As EventArgs) Handles DocumentContext.FilenameChanged
        ' Adds each new file name to the MRU list and saves the settings right away, when MRU is
        ' enabled.
        If Not String.IsNullOrEmpty(DocumentContext.Filename) AndAlso UserSettings.UseMru Then
            UserSettings.MRU.AddItem(DocumentContext.Filename)
            UserSettings.Save()
        End If
    End Sub
    ''' <summary>
    ''' Stores the chosen template's key in the product's "Template" fact and then creates the
    ''' document from the template file. A False result makes the startup dialog show again.
    ''' </summary>
    Public Function StartNewDocument(ByVal Template As Template) As Boolean
        ''' set the template
        Product.ProductSettings.GetFact("Template").value = Template.Key
        Return DocumentContext.CreateDocument(Template.Filename)
    End Function
    Private Sub UserTemplates_TemplateAction(ByVal sender As Object, ByVal TemplateAction As Templates.TemplateActionEventArgs) Handles UserTemplates.UnregisterTemplate, UserTemplates.RegisterTemplate
        ' Saves user settings on each template registration or removal, so the template list
        ' persists.
        UserSettings.Save()
    End Sub
    ''' <summary>
    ''' Matching templates are collected first and removed afterward, because removing them inside
    ''' the For Each would change the collection while it is being enumerated. The match ignores
    ''' case, so "Budget" and "BUDGET" are both removed.
    ''' </summary>
    Private Shared Sub DeleteAllTemplates(ByVal Templates As Templates, named As String)
        Dim Deleted As New List(Of Template)
        For Each Template As Template In Templates
            If String.Compare(Template.Name, Named, True) = 0 Then
                Deleted.Add(Template)
            End If
        Next
        For Each Template As Template In Deleted
            Templates.RemoveAndUnregister(Template)
        Next
    End Sub

    Public Sub SaveAsTemplate(ByVal Document As Renvetro.Document.IDocument)
        Dim TemplateCreator As ITemplateCreator = Product.TemplateCreator
        If TemplateCreator.Go(Document, Desktop) Then
            ' The success message is shown only when the import was not cancelled at the overwrite
            ' prompt.
            If ImportDocAsTemplate(Document) IsNot Nothing Then
                MessageBox.Show(
                    "Your template was created successfully. This template will now appear in a list of available templates when you start a new plan. To export this template select the Tools | Templates command.",
                    "Template Saved", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Counts the user templates whose names match the new one. With no match there is no prompt.
    ''' Yes deletes every match before adding. No keeps them, and the new template is added beside
    ''' them under its own key. Cancel returns Nothing and writes no file. For example, two existing
    ''' "Budget" templates bring up the "overwrite them all?" prompt, and Yes removes both.
    ''' </summary>
    Private Function ImportDocAsTemplate(ByVal Document As Renvetro.Document.IDocument) As Template
        Dim Template As Template 
        Template = CreateTemplate(Document)

        Dim Count As Integer = 0
        For Each Item As Template In UserTemplates
            ' This comparison ignores case, like the one in DeleteAllTemplates, so every
            ' template a "Yes" removes is counted.
            If String.Compare(Item.Name, Template.Name, True) = 0 Then
                Count += 1
            End If
        Next
        If Count = 1 Then
            Select Case MessageBox.Show("A template with the same name already exists in your list of templates. Would you like to overwrite it?",
                                        "Overwrite template?",
                                        MessageBoxButtons.YesNoCancel,
                                        MessageBoxIcon.Warning)
                Case DialogResult.Yes
                    DeleteAllTemplates(UserTemplates, Template.Name)
                Case DialogResult.Cancel
                    Return Nothing
            End Select
        ElseIf Count > 1 Then
            Select Case MessageBox.Show("Templates with the same name already exist in your list of templates. Would you like to overwrite them all?",
                                        "Overwrite templates?",
                                        MessageBoxButtons.YesNoCancel,
                                        MessageBoxIcon.Warning)
                Case DialogResult.Yes
                    DeleteAllTemplates(UserTemplates, Template.Name)
                Case DialogResult.No
                Case DialogResult.Cancel
                    Return Nothing
            End Select
        End If
        ' Creates the Templates folder if it is missing. This call does not fail when the folder
        ' already exists.
        My.Computer.FileSystem.CreateDirectory(My.Computer.FileSystem.GetParentPath(Template.Filename))
        ' The template file is written before the template is registered, so a registered template
        ' has its file on disk.
        Document.Save(Template.Filename)
        UserTemplates.AddAndRegister(Template)
        Return Template
    End Function
    Private ReadOnly Property TemplatesPath As String
        Get 
            ' Per-user folder under the application data folder, for example
            ' <AppData>\<Family>\Templates.
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), 
                                Product.Properties.Family + "\Templates")
        End Get
    End Property
    ''' <summary>
    ''' Name and description come from the document's PlanInfo settings. The file is named after a
    ''' new GUID key, so two templates with the same name never share a file.
    ''' </summary>
    Private Function CreateTemplate(ByVal Document As Renvetro.Document.IDocument) As Template
        Dim Template As New Template
        Template.Key = Guid.NewGuid.ToString
        Template.Name = Document.ContentModel.Data.SettingGroups("PlanInfo")("TemplateTitle").Value
        Template.Description = Document.ContentModel.Data.SettingGroups("PlanInfo")("TemplateDescription").Value
        Template.Filename = Path.Combine(TemplatesPath, Template.Key + ".pdtx")
        Return Template
    End Function

    Public Sub ManageTemplates()
        ' The manager edits the user's template collection directly. Through its CreateTemplate
        ' event it can import a template file.
        Dim TemplateManager As New TemplateManager(UserSettings.Templates)
        TemplateManager.HelpSystem = Product.HelpSystem
        AddHandler TemplateManager.CreateTemplate, AddressOf TemplateManager_CreateTemplate
        TemplateManager.ShowDialog(Desktop)
        RemoveHandler TemplateManager.CreateTemplate, AddressOf TemplateManager_CreateTemplate
    End Sub
    Private Sub TemplateManager_CreateTemplate(ByVal sender As Object, ByVal e As TemplateManager.CreateTemplateEventArgs)
        ' Opens the imported file in a separate document, not the current plan. e.Template is
        ' Nothing when the user cancels at the overwrite prompt.
        Dim Document As Document.IDocument = DocumentContext.GetDocumentPointer(String.Empty)
        Try
            Document.Open(e.Filename, False)
            Try
                e.Template = ImportDocAsTemplate(Document)
            Finally
                ' Closed only once opened: a document that failed to open has no workbook to
                ' close, and Close would throw.
                Document.Close()
            End Try
        Catch ex As DocumentOpeningError
            MessageBox.Show("The file you are trying to import is not a valid template or was not made to work with this version of the software.",
                            "Import Template", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            e.Cancel = True
        End Try
    End Sub
    Public Sub SaveAsTemplate()
        Const PdtxExtension As String = ".pdtx"
        ' Saves the current plan to a temp .pdtx file and reopens it as a separate document, so
        ' the template creator works on a copy and the open plan keeps its file name. The temp
        ' file is deleted afterward.
        Dim Filename As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, Guid.NewGuid.ToString + PdtxExtension)
        DocumentContext.SaveTo(Filename)
        Dim Document As Document.IDocument = DocumentContext.GetDocumentPointer(String.Empty)
        Document.Open(Filename, False)
        SaveAsTemplate(Document)
        Document.Close()
        Document = Nothing
        My.Computer.FileSystem.DeleteFile(Filename)
    End Sub
    Private Sub UserSettings_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles UserSettings.PropertyChanged
        ' Applies backup option changes to the running timer as soon as they are made, using the
        ' same minutes-to-milliseconds conversion as Startup.
        Select Case e.PropertyName
            Case "AutoBackupInterval"
                BackupTimer.Interval = UserSettings.AutoBackupInterval * 1000 * 60
            Case "AutoBackup"
                BackupTimer.Enabled = UserSettings.AutoBackup
        End Select
    End Sub
    Private Function IsAppRunning(ByVal ProcessId As Integer) As Boolean
        Try
            ' GetProcessById throws when no process has that id, so any exception is read as "not
            ' running".
            Return Process.GetProcessById(ProcessId) IsNot Nothing
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Sub DocumentContext_OnClose(ByVal sender As Object, ByVal e As EventArgs) Handles DocumentContext.OnClose
        ' Logs the value of each setting in the closing plan to the session, except the plan
        ' title. A qualified setting is logged only when it was modified, its qualifiers evaluate
        ' true and it has a value. The recovery markers are then cleared, so the next start does
        ' not offer a crash backup.
        For Each group As ISettingItemCollection In DocumentContext.CurrentDocument.ContentModel.Data.SettingGroups
            For Each item As SettingItem In group
                If item.LongID <> "PlanSettings/Title" Then
                    If TypeOf item is SettingItemQualify Then
                        With DirectCast(item, SettingItemQualify)
                            If .IsModified AndAlso .Qualifiers.Evaluate(DocumentContext.CurrentDocument.ContentModel.ExpertModel.ActionServicehandler) AndAlso item.Value IsNot Nothing Then
                                CdiLogger.AddEntry(item.LongID, item.value.tostring)
                            End If
                        End With
                    Else
                        If item.Value IsNot Nothing Then
                            CdiLogger.AddEntry(item.LongID, item.value.tostring)
                        End If
                    End If
                End If
            Next
        Next
        My.Settings.OpenFile = Nothing
        My.Settings.OpenProcessId = 0
        My.Settings.Save()
    End Sub   
    
    ''' <summary>
    ''' Closes the document and the desktop, stops automatic backups, then records "Close" and ends
    ''' the usage session.
    ''' </summary>
    Public Sub Close()
        If DocumentContext.CurrentDocument IsNot Nothing Then
            DocumentContext.CurrentDocument.Close()
        End If

        If Desktop IsNot Nothing Then            
            Desktop.Close()
        End If

        ' The backup timer stops with the program, so it keeps no closed desktop alive.
        BackupTimer.Enabled = False
        CdiLogger.AddEntry("Close")
        CdiLogger.Close()
    End Sub

    Public Sub SetupDocument()
        ' Runs the product's document setup on the current plan. BrowserForSamples calls it after
        ' opening a sample.
        Dim SetupDocument As IDocumentSetup = Product.DocumentSetup
        SetupDocument.Document = DocumentContext.CurrentDocument
        SetupDocument.Go(Desktop)
    End Sub

    Public Sub ShowResources()
        Dim Resources As IAppResources = Product.AppResources
        Resources.Go(Desktop, Nothing)
    End Sub

    Public Sub Import()
        ' These overloads pass an empty key and no startup data, or a key given as an object and
        ' cast to String.
        Me.Import(Nothing, Nothing)
    End Sub
    Public Sub Import(ByVal Key As Object)
        Me.Import(DirectCast(Key, String), Nothing)
    End Sub
     
    Public Sub Import(ByVal Key As String, StartupInfo As Object)
        Dim Importer As IImporter = Product.Importer
        Importer.TargetDocument = DocumentContext.CurrentDocument
        ' A non-empty result is a navigation key. The desktop moves to it when it implements
        ' INavigationObserver.
        Dim Result As String = Importer.Go(Desktop, Key, StartupInfo)
        If Desktop IsNot Nothing AndAlso TypeOf Desktop Is INavigationObserver AndAlso Not String.IsNullOrEmpty(Result) Then
            DirectCast(Desktop, INavigationObserver).NavigationHandler(Me, New NavigationEventArgs(Result))
        End If
        
    End Sub

    Public Sub Export()
        Dim Exporter As IExporter = Product.Exporter
        ' Passes the current document to the product's exporter, with the desktop as owner.
        Exporter.Export(DocumentContext.CurrentDocument, Desktop,Nothing)
    End Sub
     
    Public Sub BrowserForSamples()
        ' Opening a sample replaces the current plan and then runs document setup. Importing
        ' passes the sample file as startup data under the "Document" key. Nothing happens when
        ' the viewer check fails.
        If AcrobatHelper.CheckForAcrobat(Desktop, UserSettings.AcrobatWarning) Then
            Dim SampleBrowser As ISampleBrowser = Product.SampleBrowser
            SampleBrowser.AllowImport = True
            SampleBrowser.AllowOpen = True
            AddHandler SampleBrowser.Open, AddressOf SampleBrowser_Open
            Dim SampleBrowserAction As SampleBrowserAction = SampleBrowser.Go(Desktop,Nothing)
            Select Case SampleBrowserAction.Action
                Case EnumAction.OpenDocument
                    DocumentContext.OpenDocumentFrom(SampleBrowserAction.Filename, "SampleBrowser")
                    SetupDocument()
                Case EnumAction.ImportDocument
                    Import("Document", SampleBrowserAction.Filename)
            End Select
            RemoveHandler SampleBrowser.Open, AddressOf SampleBrowser_Open
            SampleBrowser = Nothing
        End If
    End Sub
    Private Sub SampleBrowser_Open(ByVal sender As Object, ByVal e As Renvetro.Core.OpenSampleEventArgs)
        If Desktop IsNot Nothing Then
            ' Asks the desktop whether the current plan may be closed, which may prompt to save.
            ' Opening the sample is cancelled if it may not.
            e.Cancel = Not Desktop.CanClose
        End If
    End Sub
    
    Public Sub Register()
        Product.Registration.Go(Desktop)
    End Sub

    Public Sub SendEmail()
        ' The file is saved into a temp subfolder under the plan's default file name, handed to
        ' the mail helper with the plan title and then deleted. If the save fails, nothing is
        ' sent. OutputFolder is reused to hold the file path.
        Dim OutputFolder As String = My.Computer.FileSystem.CombinePath(My.Computer.FileSystem.SpecialDirectories.Temp, "Fabrikam Planning")
        If Not My.Computer.FileSystem.DirectoryExists(OutputFolder) Then
            My.Computer.FileSystem.CreateDirectory(OutputFolder)
        End If
        OutputFolder = My.Computer.FileSystem.CombinePath(OutputFolder, GetDefaultFilename)
        If DocumentContext.SaveTo(OutputFolder) Then
            SendFileTo.MAPI.SendMail(OutputFolder, GetDocumentTitle)
            My.Computer.FileSystem.DeleteFile(OutputFolder)
        End If
    End Sub

    Public Sub About()
        Dim AboutBox As New AboutBox()
        ' Picks the 48x48 size from the product icon for the about box.
        AboutBox.ProductIcon = New Icon(Product.Icon, 48, 48).ToBitmap()
        AboutBox.LicenseAgreement = Product.LicenseAgreement
        AboutBox.Version = Product.Version
        AboutBox.SerialNumber = Product.SerialNumber
        AboutBox.ShowDialog(Desktop)
        AboutBox.Dispose()
    End Sub

    Public Sub Upgrade()
        Dim Upgrader As IUpgrader = Product.Upgrader
        ' A successful upgrade applies only after a restart, as the message tells the user.
        If Upgrader.Go(Product.SerialNumber) Then
            MessageBox.Show("Thank you for upgrading. You will need to restart the application for your upgrade to take affect.",
                            "Restart to Upgrade", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Public Sub DesktopOptions()
        ' The options window edits UserSettings directly. Backup option changes reach the timer
        ' through UserSettings_PropertyChanged.
        Dim Window As New DesktopOptions(UserSettings)
        Window.ShowDialog(Desktop)
        Window.Dispose()
    End Sub

    Public Sub Reports()
        Dim Reporter As IReporter = Product.Reporter
        ' Passes the current document to the product's reporter, with the desktop as owner.
        Reporter.Go(DocumentContext.CurrentDocument, Desktop, Nothing)
    End Sub
    
    Private Sub DocumentContext_BeforeCreate(ByVal sender As Object, ByVal e As DocumentLoadEventArgs) Handles DocumentContext.BeforeCreate
        ' The progress display opens on BeforeCreate or BeforeOpen, shows step text on the On*
        ' events, and closes on AfterCreate, AfterOpen or OpenFailed.
        StartProgress()
        Progress.Description = "Creating document"
    End Sub
    Private Sub DocumentContext_BeforeOpen(ByVal sender As Object, ByVal e As DocumentLoadEventArgs) Handles DocumentContext.BeforeOpen
        ' No progress display is started when the event carries no document.
        If e.Document Is Nothing Then Return
        StartProgress()
        Progress.Description = "Opening document"
    End Sub
    Private Sub DocumentContext_OnCreate(ByVal sender As Object, ByVal e As DocumentLoadEventArgs) Handles DocumentContext.OnCreate
        Progress.Description = "Document created"
    End Sub
    Private Sub DocumentContext_OnDocumentInitialize(ByVal sender As Object, ByVal e As Document.DocumentEventArgs) Handles DocumentContext.OnDocumentInitialize
        Progress.Description = "Initializing document"
    End Sub
    Private Sub DocumentContext_OnOpen(ByVal sender As Object, ByVal e As DocumentLoadEventArgs) Handles DocumentContext.OnOpen
        Progress.Description = "Document opened"
    End Sub
    Private Sub DocumentContext_OpenFailed(ByVal sender As Object, ByVal e As EventArgs) Handles DocumentContext.OpenFailed
        FinishProgress()
    End Sub       
    Private Sub DocumentContext_AfterCreate(ByVal sender As Object, ByVal e As EventArgs) Handles DocumentContext.AfterCreate
        FinishProgress()
    End Sub
    Private Sub DocumentContext_AfterOpen(ByVal sender As Object, ByVal e As EventArgs) Handles DocumentContext.AfterOpen
        FinishProgress()
    End Sub
    Private Sub DocumentObserver_BeforeConversion(ByVal sender As Object, ByVal e As DocumentLoadEventArgs) Handles DocumentObserver.BeforeConversion
        ' A document whose PlanInfo/Family matches this product's family is only analyzed. A
        ' missing group or item, or another family, counts as a conversion.
        If e.Document.ContentModel.Data.SettingGroups.Contains("PlanInfo") AndAlso e.Document.ContentModel.Data.SettingGroups("PlanInfo").Contains("Family") AndAlso e.Document.ContentModel.Data.SettingGroups("PlanInfo")("Family").Value = Product.Properties.Family Then
            DocumentObserver.ProgressUI.Description = "Analyzing document"
        Else
            DocumentObserver.ProgressUI.Description = "Converting document"
        End If
    End Sub
    
    Public Sub StartProgress()
        ' The desktop becomes the owner only when it is a window. Before Startup creates it,
        ' Desktop is Nothing and the progress has no owner.
        If TypeOf Desktop Is IWin32Window Then
            Progress.OwnerWindow = DirectCast(Desktop, IWin32Window)
        End If
        Progress.Start()
    End Sub
    Public Sub RefreshProgress(ByVal PercentFinished As Integer)
        Progress.Value = PercentFinished
    End Sub
    Public Sub FinishProgress()
        ' Clearing the owner afterward keeps the progress object from holding on to the desktop.
        Progress.Finish()
        Progress.OwnerWindow = Nothing
    End Sub
    ''' <summary>
    ''' Shared by the document event handlers above; separate from the observer's ProgressUI.
    ''' </summary>
    Public Progress As New Progress
   
End Class
