' Cancelable event arguments that carry a publish document and printer settings.
Imports System.ComponentModel
Imports System.Drawing.Printing

Public Class ShowDialogEventArgs : Inherits CancelEventArgs

    Public Document As PublishDocument
    Public PrinterSettings As PrinterSettings

End Class
