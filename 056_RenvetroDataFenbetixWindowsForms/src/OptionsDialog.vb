''' <summary>
''' The options dialog of one kind of item: a tab per options page, with OK and Cancel.
''' </summary>
Public Class OptionsDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created where they are declared, so the constructor can set them up before adding them.
    ''' </summary>
    Friend WithEvents Pages As New TabControl
    Friend WithEvents OK_Button As New Button
    Friend WithEvents Cancel_Button As New Button

    Public Sub New(ByVal title As String)
        Me.Text = title
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(460, 380)
        Dim buttons As New FlowLayoutPanel
        buttons.Dock = DockStyle.Bottom
        buttons.FlowDirection = FlowDirection.RightToLeft
        buttons.Height = 36
        Pages.Name = "Pages"
        OK_Button.Name = "OK_Button"
        Cancel_Button.Name = "Cancel_Button"
        Cancel_Button.Text = "Cancel"
        ' A button with a DialogResult closes the modal dialog with that result, which
        ' OptionsCommand checks for OK.
        Cancel_Button.DialogResult = DialogResult.Cancel
        OK_Button.Text = "OK"
        OK_Button.DialogResult = DialogResult.OK
        ' With RightToLeft flow the first control added sits at the right edge, so Cancel is
        ' rightmost and OK is to its left.
        buttons.Controls.Add(Cancel_Button)
        buttons.Controls.Add(OK_Button)
        Pages.Dock = DockStyle.Fill
        ' Docking is laid out from the last added control back, so the bottom strip takes its
        ' space first and the tab control fills what is left.
        Me.Controls.Add(Pages)
        Me.Controls.Add(buttons)
        ' Enter presses OK and Esc presses Cancel.
        Me.AcceptButton = OK_Button
        Me.CancelButton = Cancel_Button
    End Sub

    Public Sub AddPage(ByVal key As String, ByVal text As String, ByVal page As Control)
        Dim tab As New TabPage(text)
        ' The tab's Name is the key SelectPage looks for.
        tab.Name = key
        page.Dock = DockStyle.Fill
        tab.Controls.Add(page)
        Pages.TabPages.Add(tab)
    End Sub

    ''' <summary>
    ''' Selects the page with this key; an unknown key keeps the first page.
    ''' </summary>
    Public Sub SelectPage(ByVal key As String)
        ' If nothing is selected, the first tab added stays selected.
        If Pages.TabPages.ContainsKey(key) Then Pages.SelectedTab = Pages.TabPages(key)
    End Sub
End Class
