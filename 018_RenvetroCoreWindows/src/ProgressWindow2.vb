''' <summary>
''' Shows a status message followed by a "Please wait..." line and keeps the user from closing the
''' form, so calling code must dismiss it with ForceClose. The FormClosing handler and ForceClose
''' share the AllowClose flag to tell a code-driven close from a user's attempt. On load the form
''' takes the system icon title font, one point larger.
''' </summary>
Public Class ProgressWindow2

    Dim AllowClose As Boolean = False

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Dim _Status As String
    Public Property Status() As String
        Get
            Return _Status
        End Get
        Set(ByVal value As String)
            _Status = value
            LabelDescription.Text = _Status & vbCrLf & "Please wait..."
        End Set
    End Property

    Private Sub ProgressWindow2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Font = GetFont(SystemFonts.IconTitleFont, 1)
    End Sub

    ''' <summary>
    ''' If the family does not support the requested style, the Font constructor throws
    ''' ArgumentException, and the source font's own style is used instead.
    ''' </summary>
    Private Shared Function GetFont(ByVal Font As Font, ByVal SizeOffset As Integer, Optional ByVal Style As FontStyle = FontStyle.Regular) As Font
        Try
            Return New Font(Font.FontFamily, Font.Size + SizeOffset, Style)
        Catch ex As ArgumentException
            Return New Font(Font.FontFamily, Font.Size + SizeOffset, Font.Style)
        End Try
    End Function


    Private Sub FormProgress_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only UserClosing is blocked, so closes for other reasons, such as application exit or a
        ' Windows shutdown, still go ahead.
        If (e.CloseReason = CloseReason.UserClosing) And (Not AllowClose) Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Close() called from code also reports UserClosing, so the flag is raised only around the
    ''' call and then cleared so later user attempts are blocked again.
    ''' </summary>
    Public Sub ForceClose()
        AllowClose = True
        Close()
        AllowClose = False
    End Sub
End Class
