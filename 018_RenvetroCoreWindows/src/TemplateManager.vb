' Shows the installed templates in a list box and lets the user import, export or uninstall them,
' with each entry's description shown under the list. The constructor takes a Templates
' collection, gives any nameless entry a placeholder name, fills the list and selects the first
' entry. Import does not read files itself: it raises CreateTemplate with the chosen path and adds
' whatever Template the handler supplies. Export copies the selected template's file, uninstall
' calls RemoveAndUnregister on the collection, and help requests go to the HelpSystem field, which
' must be assigned before the user asks for help.
Imports System.Xml.XPath

Imports Renvetro.Views
Imports Renvetro.Document
Imports Renvetro.Fact
Imports Renvetro.Core
Imports Renvetro.Core.TemplateCreator

Partial Public Class TemplateManager
    Inherits System.Windows.Forms.Form

    Public Templates As Templates

    Public HelpSystem As Renvetro.Core.HelpSystem.IHelpSystem

    ''' <summary>
    ''' Raised by Import with the file the user picked; a handler should either set Template or set
    ''' Cancel, because an uncancelled result is added to the list as it stands.
    ''' </summary>
    Public Event CreateTemplate(ByVal sender As Object, ByVal e As CreateTemplateEventArgs)
    Public Class CreateTemplateEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public Filename As String
        Public Template As Template

        Public Sub New(ByVal Filename As String)
            Me.Filename = Filename
        End Sub
    End Class

    Private Sub Me_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        ShowHelp()
        ' Cancelling stops the form's default help-button behaviour, so the click opens the topic
        ' at once instead of switching to context-help mode.
        e.Cancel = True
    End Sub

    Private Sub Me_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ShowHelp()
    End Sub

    Private Sub ShowHelp()
        HelpSystem.ShowTopic("Tools_Template_Manager", Me)
    End Sub

    Private Sub TemplateManager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Font = SystemFonts.IconTitleFont
    End Sub

    Public Sub New(ByVal Templates As Templates)
        MyBase.New()
        InitializeComponent()

        ' The names are fixed on the caller's own Template objects, since CleanTemplates edits
        ' them in place and returns the same collection.
        Me.Templates = CleanTemplates(Templates)
        RefreshList()
        ' Selecting the first entry fires SelectedValueChanged, which fills the description and
        ' enables Export and Uninstall; with an empty list both stay as the designer left them.
        If ListBox.Items.Count > 0 Then
            ListBox.SelectedIndex = 0
        End If
    End Sub

    Private Function CleanTemplates(ByVal Templates As Templates) As Templates
        For Each Item As Template In Templates
            If Item.Name Is Nothing Then
                Item.Name = "[blank]"
            End If
        Next
        Return Templates
    End Function

    Private Sub RefreshList()
        ListBox.Items.Clear()
        For Each Template As Template In Templates
            ListBox.Items.Add(Template)
        Next
    End Sub

    Private Sub ListBox_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox.SelectedValueChanged
        ' Export and Uninstall both cast SelectedItem to Template, so they are only enabled while
        ' something is selected.
        ButtonUninstall.Enabled = ListBox.SelectedItem IsNot Nothing
        ButtonExport.Enabled = ListBox.SelectedItem IsNot Nothing
        If ListBox.SelectedItem IsNot Nothing Then
            LabelDescription.Text = CType(ListBox.SelectedItem, Template).Description
        Else
            LabelDescription.Text = String.Empty
        End If
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

    Private Sub ButtonImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonImport.Click
        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim EventArgs As New CreateTemplateEventArgs(OpenFileDialog1.FileName)
            RaiseEvent CreateTemplate(Me, EventArgs)
            If Not EventArgs.Cancel Then
                ListBox.Items.Add(EventArgs.Template)
                ' Selecting the new last entry shows its description and enables the buttons.
                ListBox.SelectedIndex = ListBox.Items.Count - 1
            End If
        End If
    End Sub

    Private Sub ButtonExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonExport.Click
        ' The entry's display text is offered as the default name in the save dialog.
        SaveFileDialog1.FileName = ListBox.SelectedItem.ToString
        If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            With CType(ListBox.SelectedItem, Template)
                ' The True argument overwrites an existing file at the chosen path without asking
                ' again.
                My.Computer.FileSystem.CopyFile(.Filename, SaveFileDialog1.FileName, True)
            End With
        End If
    End Sub

    Private Sub ButtonUninstall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonUninstall.Click
        Me.Templates.RemoveAndUnregister(CType(ListBox.SelectedItem, Template))
        ListBox.Items.Remove(ListBox.SelectedItem)
    End Sub
End Class
