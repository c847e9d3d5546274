' Applies the Explorer visual theme to this tree view on Vista or later, once its window handle
' exists.
Imports System.Windows.Forms

Public Class VistaTreeview
    Inherits TreeView

    Protected Overrides Sub OnHandleCreated(ByVal e As System.EventArgs)
        MyBase.OnHandleCreated(e)
        If NativeMethods.IsVistaOrLater Then
            NativeMethods.SetWindowTheme(Me.Handle, "explorer", Nothing)
        End If
    End Sub
End Class
