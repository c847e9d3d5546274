Imports System.ComponentModel
Imports System.Windows.Forms
Imports Microsoft.Win32

Namespace Renvetro.Editions

    ''' <summary>
    ''' Keeps the serial number of one product in the user's registry under the product key, and
    ''' asks the user for one. IsProductAllowed tells which product codes this program takes.
    ''' </summary>
    Public Class SerialHelper
        Implements Renvetro.Core.ISerialNumber

        Private IsProductAllowed As Predicate(Of String)
        Private ProductKey As String

        Public Sub New(ByVal IsProductAllowed As Predicate(Of String), ByVal ProductKey As String)
            Me.IsProductAllowed = IsProductAllowed
            Me.ProductKey = ProductKey
        End Sub

        Private ReadOnly Property RegistryPath() As String
            Get
                Return "Software\Renvetro\" & ProductKey
            End Get
        End Property

        ''' <summary>
        ''' The kept serial, or Nothing. Formatted puts a "-" after every five characters.
        ''' </summary>
        Public Function GetSerial(ByVal Formatted As Boolean) As String
            Dim Serial As String
            Using Key As RegistryKey = Registry.CurrentUser.OpenSubKey(RegistryPath)
                If Key Is Nothing Then Return Nothing
                Serial = TryCast(Key.GetValue("SerialNumber"), String)
            End Using
            If Not Formatted OrElse Serial Is Nothing Then Return Serial

            Dim Groups As New List(Of String)
            For Index As Integer = 0 To Serial.Length - 1 Step 5
                Groups.Add(Serial.Substring(Index, Math.Min(5, Serial.Length - Index)))
            Next
            Return String.Join("-", Groups.ToArray)
        End Function

        ''' <summary>
        ''' True only when the kept serial is valid.
        ''' </summary>
        Public Function SerialExists() As Boolean Implements Renvetro.Core.ISerialNumber.SerialNumberExists
            Return IsSerialNumberValid(GetSerial(False))
        End Function

        Public Function GetProductCode() As String
            Return ProductCodeOf(GetSerial(False))
        End Function

        ''' <summary>
        ''' A serial names its product code by a scheme that this code does not hold, so no product
        ''' code can be read from a serial.
        ''' </summary>
        Private Shared Function ProductCodeOf(ByVal SerialNumber As String) As String
            Return Nothing
        End Function

        ''' <summary>
        ''' A serial is valid when its product code is one this program takes. No serial can be
        ''' verified here, so none is valid.
        ''' </summary>
        Public Function IsSerialNumberValid(ByVal SerialNumber As String) As Boolean Implements Renvetro.Core.ISerialNumber.IsSerialNumberValid
            Dim Code As String = ProductCodeOf(SerialNumber)
            Return Code IsNot Nothing AndAlso IsProductAllowed(Code)
        End Function

        Public Sub SaveSerialNumber(ByVal SerialNumber As String) Implements Renvetro.Core.ISerialNumber.SaveSerialNumber
            Using Key As RegistryKey = Registry.CurrentUser.CreateSubKey(RegistryPath)
                Key.SetValue("SerialNumber", SerialNumber)
            End Using
        End Sub

        Public ReadOnly Property SerialNumber() As String Implements Renvetro.Core.ISerialNumber.SerialNumber
            Get
                Return GetSerial(False)
            End Get
        End Property

        Public ReadOnly Property FormattedSerialNumber() As String Implements Renvetro.Core.ISerialNumber.FormattedSerialNumber
            Get
                Return GetSerial(True)
            End Get
        End Property

        Public ReadOnly Property ProductCode() As String Implements Renvetro.Core.ISerialNumber.ProductCode
            Get
                Return GetProductCode()
            End Get
        End Property

        ''' <summary>
        ''' Asks for a serial until a valid one is typed, which is then kept, or until the user
        ''' cancels, which sets e.Cancel.
        ''' </summary>
        Public Sub OnAcquireSerialNumber(ByVal sender As Object, ByVal e As CancelEventArgs) Implements Renvetro.Core.ISerialNumber.OnAcquireSerialNumber
            Dim Owner As IWin32Window = Nothing
            If TypeOf sender Is Control AndAlso DirectCast(sender, Control).Visible Then Owner = DirectCast(sender, Control)

            Using Dialog As New SerialNumberDialog
                Do
                    If Dialog.ShowDialog(Owner) <> DialogResult.OK Then
                        e.Cancel = True
                        Return
                    End If
                    If IsSerialNumberValid(Dialog.Input.UnformattedSerialNumber) Then
                        SaveSerialNumber(Dialog.Input.UnformattedSerialNumber)
                        Return
                    End If
                    MessageBox.Show("The serial number you've entered is not valid. Please make sure you've entered it correctly", "Serial Number Invalid", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Loop
            End Using
        End Sub

        Private Class SerialNumberDialog
            Inherits Form

            Public Input As New SerialNumberInput

            Public Sub New()
                Dim Label As New Label
                Dim ButtonOK As New Button
                Dim ButtonCancel As New Button

                Text = "Serial Number"
                FormBorderStyle = FormBorderStyle.FixedDialog
                MaximizeBox = False
                MinimizeBox = False
                StartPosition = FormStartPosition.CenterScreen
                ClientSize = New Drawing.Size(300, 110)

                Label.Text = "Serial Number:"
                Label.SetBounds(12, 15, 276, 20)
                Input.Mask = "#####-#####-#####-#####"
                Input.SetBounds(12, 38, 276, 23)
                ButtonOK.Text = "OK"
                ButtonOK.DialogResult = DialogResult.OK
                ButtonOK.SetBounds(132, 75, 75, 23)
                ButtonCancel.Text = "Cancel"
                ButtonCancel.DialogResult = DialogResult.Cancel
                ButtonCancel.SetBounds(213, 75, 75, 23)

                Controls.AddRange(New Control() {Label, Input, ButtonOK, ButtonCancel})
                AcceptButton = ButtonOK
                CancelButton = ButtonCancel
            End Sub
        End Class

    End Class

End Namespace
