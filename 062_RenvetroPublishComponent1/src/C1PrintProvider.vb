' Sends the built document to a printer. The abstract base adds a PrinterSettings object to every
' print provider, and C1PrintProvider picks either the printer the user chooses in a PrintDialog
' or those stored settings, building the document only once a printer is settled.
Imports System.Windows.Forms
Imports C1.C1Preview
Imports System.Drawing.Printing

Public MustInherit Class C1PrintProviderBase
    Inherits C1PublishProvider

    ' Properties
    <System.Xml.Serialization.XmlIgnore()> _
    Public PrinterSettings As PrinterSettings

    ' Methods
    Public Sub New()
        Me.PrinterSettings = New PrinterSettings
    End Sub

End Class

Public Class C1PrintProvider
    Inherits C1PrintProviderBase

    ' Methods
    Public Sub New()
        Me.ID = "PrintProvider"
        Me.UseDialog = True

    End Sub

    Public Overrides Sub Go(ByVal args As Object())
        ' Checked before anything else, so a machine without printers gets a message and no
        ' document is ever built.
        If PrinterSettings.InstalledPrinters.Count = 0 Then
            MsgBox("Sorry, you do not have a printer set up for your computer.  This print job was cancelled.", MsgBoxStyle.Exclamation, "Printer not available")
            Exit Sub
        End If

        ' UseDialog is set to True in the constructor, so the dialog is shown unless a caller
        ' turns it off.
        If Me.UseDialog Then
            Dim dialog As New PrintDialog
            ' A PrintDocument is given to the dialog, and AllowSomePages lets the user choose a
            ' page range.
            dialog.Document = New PrintDocument
            dialog.AllowSomePages = True
            If dialog.ShowDialog() = DialogResult.OK Then
                ' The document is built only after OK, so cancelling the dialog skips both the
                ' build and the print.
                MyBase.Go(args)
                MyBase.Print(dialog.PrinterSettings, True)
            End If
        Else
            MyBase.Go(args)
            ' Without a dialog, the PrinterSettings field is used; it is created in the base
            ' constructor.
            MyBase.Print(PrinterSettings, True)
        End If
    End Sub

End Class
