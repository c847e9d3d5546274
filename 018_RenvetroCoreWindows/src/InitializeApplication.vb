Imports Renvetro.Core.HelpSystem

''' <summary>
''' First-run dialog: the user opts in or out of automatic updates and of uploading the Customer
''' Driven Improvement Program logs. OK keeps the choices; the title-bar help button opens the help.
''' </summary>
Public Class InitializeApplication
    Inherits Form

    ''' <summary>
    ''' This may stay Nothing; the help button then does nothing, but its default behaviour is still
    ''' cancelled.
    ''' </summary>
    Public HelpSystem As IHelpSystem

    Private WithEvents CheckBoxUpdate As New CheckBox
    Private WithEvents CheckBoxCdi As New CheckBox
    Private WithEvents ButtonOK As New Button
    Private WithEvents ButtonCancel As New Button

    Public Sub New()
        Text = "Welcome"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ' Windows Forms shows the help button only when the maximize and minimize boxes are off,
        ' as they are set above.
        HelpButton = True
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(405, 130)
        Dim Intro As New Label With {.AutoSize = False, .Location = New Point(12, 12), .Size = New Size(381, 30),
            .Text = "Choose how the program keeps itself up to date and whether it may send usage logs. You can change this later under Check for Updates."}
        CheckBoxUpdate.Text = "Automatically Download Updates"
        CheckBoxUpdate.AutoSize = True
        CheckBoxUpdate.Location = New Point(15, 48)
        CheckBoxCdi.Text = "Upload Customer Driven Improvement Program Logs"
        CheckBoxCdi.AutoSize = True
        CheckBoxCdi.Location = New Point(15, 70)
        ButtonOK.Text = "OK"
        ' When shown with ShowDialog, either button closes the dialog with its result, and
        ' AcceptButton and CancelButton map Enter and Esc to them.
        ButtonOK.DialogResult = DialogResult.OK
        ButtonOK.Location = New Point(237, 98)
        ButtonCancel.Text = "Cancel"
        ButtonCancel.DialogResult = DialogResult.Cancel
        ButtonCancel.Location = New Point(318, 98)
        Controls.AddRange(New Control() {Intro, CheckBoxUpdate, CheckBoxCdi, ButtonOK, ButtonCancel})
        AcceptButton = ButtonOK
        CancelButton = ButtonCancel
    End Sub

    ''' <summary>
    ''' The properties only mirror the check boxes and nothing is stored here; callers set them
    ''' before showing the dialog and read them after it closes. They still hold the ticked state
    ''' after Cancel, so callers must check the DialogResult.
    ''' </summary>
    Public Property UpdateEnabled() As Boolean
        Get
            Return CheckBoxUpdate.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxUpdate.Checked = value
        End Set
    End Property

    Public Property CdiEnabled() As Boolean
        Get
            Return CheckBoxCdi.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxCdi.Checked = value
        End Set
    End Property

    Private Sub Me_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        If HelpSystem IsNot Nothing Then HelpSystem.ShowContents(Me)
        ' Cancelling stops Windows Forms from switching to the question-mark help cursor after the
        ' help has opened.
        e.Cancel = True
    End Sub
End Class
