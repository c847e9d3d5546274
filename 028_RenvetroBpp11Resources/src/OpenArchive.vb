' Shows the archive browser as a feature. Go casts the document to IArchive, fills the one dialog
' instance this feature holds, and shows it modally over the parent when the parent is a window.
' It raises Shutdown after the dialog closes.
Imports Renvetro.Core.Feature
Imports Renvetro.Document
Imports System.Drawing

Public Class OpenArchive
    Implements Renvetro.Core.Feature.IFeature

    Private OpenArchiveWindow As New OpenArchiveWindow

    Public Property FileIcon() As System.Drawing.Icon
        Get
            Return OpenArchiveWindow.FileIcon
        End Get
        Set(ByVal value As System.Drawing.Icon)
            OpenArchiveWindow.FileIcon = value
        End Set
    End Property

    Public Event Shutdown(ByVal sndr As Object, ByVal e As System.EventArgs) Implements Renvetro.Core.Feature.IFeature.Shutdown

    Public Sub Go(ByVal Document As Renvetro.Document.IDocument, ByVal Parent As Object) Implements Renvetro.Core.Feature.IFeature.Go
        Dim win As System.Windows.Forms.IWin32Window = Nothing
        If TypeOf (Parent) Is Windows.Forms.IWin32Window Then
            win = CType(Parent, System.Windows.Forms.IWin32Window)
        End If
        ' The cast throws if the document does not implement IArchive. The same window is reused
        ' on every call, so Init must refill it before each ShowDialog.
        OpenArchiveWindow.Init(CType(Document, IArchive))
        OpenArchiveWindow.ShowDialog(win)
        RaiseEvent Shutdown(Me, EventArgs.Empty)
    End Sub

End Class
