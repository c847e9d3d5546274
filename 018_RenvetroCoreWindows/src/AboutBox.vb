' An about dialog whose properties write straight into its controls: SerialNumber fills the serial
' text box, Version fills the version label with a prefix, and ProductIcon and LicenseAgreement
' read and write the picture box and rich text box directly. On load it switches to the system
' icon title font, uses Courier New for the serial number and makes the warning label one point
' smaller. The modify button asks the serial number object for a new serial. Unless that is
' cancelled, it refreshes the text box and tells the user to restart if the product code changed.
Imports System.ComponentModel

Public Class AboutBox

    Private _SerialNumber As ISerialNumber
    Private _Version As String

    Public Property SerialNumber() As ISerialNumber
        Get
            Return _SerialNumber
        End Get
        Set(ByVal Value As ISerialNumber)
            _SerialNumber = Value
            ' Value must not be Nothing, because its FormattedSerialNumber is read at once;
            ' ButtonModify_Click also relies on this field being set.
            TextBoxSerialNumber.Text = _SerialNumber.FormattedSerialNumber
        End Set
    End Property

    Public Property ProductIcon() As Image
        Get
            Return PictureBoxIcon.Image
        End Get
        Set(ByVal Value As Image)
            PictureBoxIcon.Image = Value
        End Set
    End Property

    Public Property Version() As String
        Get
            Return _Version
        End Get
        Set(ByVal Value As String)
            _Version = Value
            LabelVersion.Text = "Version: " & Value
        End Set
    End Property

    Public Property LicenseAgreement() As String
        Get
            ' The value is RTF markup, so the setter expects RTF rather than plain text.
            Return RichTextBox.Rtf
        End Get
        Set(ByVal Value As String)
            RichTextBox.Rtf = Value
        End Set
    End Property

    Private Sub AboutBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Font = SystemFonts.IconTitleFont
        TextBoxSerialNumber.Font = New Font(New FontFamily("Courier New"), Font.Size)
        LabelWarning.Font = GetFont(Font, -1)
    End Sub

    Private Shared Function GetFont(ByVal Font As Font, ByVal SizeOffset As Integer, Optional ByVal Style As FontStyle = FontStyle.Regular) As Font
        Try
            ' Keeps the family and adds the offset to the size, so a 9-point base with offset -1
            ' gives 8 points.
            Return New System.Drawing.Font(Font.FontFamily, Font.Size + SizeOffset, Style)
        Catch e As ArgumentException
            ' If the family rejects the requested style, the constructor throws ArgumentException
            ' and the base font's own style is used instead.
            Return New System.Drawing.Font(Font.FontFamily, Font.Size + SizeOffset, Font.Style)
        End Try
    End Function

    Private Sub ButtonClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

    Private Sub ButtonModify_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonModify.Click

        Const _Message As String = "Thank you for upgrading. You will need to restart the application for your upgrade to take affect."
        ' The product code is captured before acquisition so that a change can be detected
        ' afterwards.
        Dim Key As String = _SerialNumber.ProductCode
        Dim cea As New CancelEventArgs

        _SerialNumber.OnAcquireSerialNumber(Me, cea)
        ' If Cancel is set during acquisition, the refresh and the restart message are skipped.
        If Not cea.Cancel Then
            TextBoxSerialNumber.Text = _SerialNumber.FormattedSerialNumber
            If Key <> _SerialNumber.ProductCode Then
                MessageBox.Show(_Message, "Restart to Upgrade", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

    End Sub

End Class
