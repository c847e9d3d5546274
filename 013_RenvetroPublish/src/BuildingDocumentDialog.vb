Imports System.ComponentModel
Public Class BuildingDocumentDialog
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public WithEvents PublishProvider As IPublishProvider
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Label1.Text = "Cancel button pressed..."
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs only when UseProgressBar is set. A percentage above 100 is shown as 100; a negative one makes
    ''' the Value assignment throw; the error is swallowed and the bar keeps its last value.
    ''' </summary>
    Public Sub NotifyProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        If Me.UseProgressBar Then
            Try
                If e.UserState IsNot Nothing Then
                    Me.ProgressBar1.Text = e.UserState.ToString
                End If
                Me.ProgressBar1.Value = Math.Min(e.ProgressPercentage, 100)
                If e.ProgressPercentage >= 100 Then
                    Me.ProgressBar1.Value = 100
                    Me.ProgressBar1.Text = ""
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    Private _useProgressBar As Boolean = False
    ''' <summary>
    ''' Turning this on shows the progress bar in place of the picture, and turning it off brings
    ''' the picture back.
    ''' </summary>
    Public Property UseProgressBar() As Boolean
        Get
            Return _useProgressBar
        End Get
        Set(ByVal value As Boolean)
            _useProgressBar = value
            Me.ProgressBar1.Visible = value
            Me.PictureBox1.Visible = Not value
        End Set
    End Property
End Class
