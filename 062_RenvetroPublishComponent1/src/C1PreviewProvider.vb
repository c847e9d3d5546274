' Shows the built document in a modal preview window: Go builds it through the base provider,
' then, unless Cancel is set, hands this instance to C1PreviewDialog.
Imports System.Windows.Forms
Imports C1.C1Preview


Public Class C1PreviewProvider
    Inherits C1PrintProviderBase


    ' Methods
    Public Sub New()
        Me.ID = "PreviewProvider"
    End Sub

    Public Overrides Sub Go(ByVal args As Object())
        MyBase.Go(args)

        If Not Cancel Then
            Dim dlg As New C1PreviewDialog
            dlg.C1PrintDocument = Me
            dlg.ShowDialog()
            dlg.Dispose()
        End If
    End Sub

End Class
