''' <summary>
''' Modal progress UI driven by an explicit sequence. Init builds a ProgressWindow2 and copies any
''' stored Description into it, Go shows it as a dialog owned by OwnerWindow and blocks until it
''' closes, and Stop closes, disposes and forgets it.
''' </summary>
Public Class Progress2
    Implements Document.IProgressUI
    Public OwnerWindow As IWin32Window
    Private ProgressWindow As ProgressWindow2

    Private _Description As String
    Public Property Description() As String Implements Document.IProgressUI.Description
        Get
            Return _Description
        End Get
        Set(ByVal Value As String)
            _Description = Value
            If InProgress Then
                ProgressWindow.Status = Value
                ProgressWindow.Refresh()
            End If
        End Set
    End Property

    Public ReadOnly Property InProgress() As Boolean Implements Document.IProgressUI.InProgress
        Get
            Return Not (ProgressWindow Is Nothing)
        End Get
    End Property

    Public Sub Go() Implements Document.IProgressUI.Go
        ' Init must have run first; otherwise the window field is Nothing and this call fails.
        ProgressWindow.ShowDialog(OwnerWindow)
    End Sub

    Public Sub [Stop]() Implements Document.IProgressUI.Stop
        ' Clearing the description keeps it from being carried into the next Init.
        _Description = Nothing
        ProgressWindow.ForceClose()
        ProgressWindow.Dispose()
        ProgressWindow = Nothing
    End Sub

    Public Sub Init() Implements Document.IProgressUI.Init
        ProgressWindow = New ProgressWindow2
        If Not String.IsNullOrEmpty(_Description) Then
            ProgressWindow.Status = _Description
        End If
    End Sub

End Class
