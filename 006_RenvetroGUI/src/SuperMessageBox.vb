''' <summary>
''' Yes/No warning dialog that shows a message and a link, re-raising link clicks as its own
''' LinkClicked event. Buttons set DialogResult to Yes or No and close the form, and FormClosing
''' turns any other user-initiated close into No.
''' </summary>
Public Class SuperMessageBox

    Public Delegate Sub LinkClickedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    Public Event LinkClicked As LinkClickedEventHandler

    Public Property MessageText() As String
        Get
            Return Label1.Text
        End Get
        Set(ByVal value As String)
            Label1.Text = value
        End Set
    End Property


    Public Property LinkText() As String
        Get
            Return LinkLabel1.Text
        End Get
        Set(ByVal value As String)
            LinkLabel1.Text = value
        End Set
    End Property

    Private Sub SuperMessageBox_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' A user close without a Yes result, such as from the title-bar close box, is reported as
        ' No.
        If e.CloseReason = CloseReason.UserClosing Then
            If DialogResult <> System.Windows.Forms.DialogResult.Yes Then
                DialogResult = System.Windows.Forms.DialogResult.No
            End If
        End If
    End Sub

    Private Sub SuperMessageBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The standard warning icon and the system message-box font are applied when the form
        ' loads.
        PictureBox1.Image = SystemIcons.Warning.ToBitmap()

        ' In Windows XP, the GetFont method incorrectly returns the caption font instead of the menu font. The font returned is the one specified in the Menu Appearance of the Display Properties.
        Font = SystemFonts.MessageBoxFont
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The link click is forwarded with empty event args, so handlers learn only that the link
        ' was clicked.
        RaiseEvent LinkClicked(Me, EventArgs.Empty)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' FormClosing leaves a Yes result unchanged, so this choice survives the Close call.
        DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub
End Class
