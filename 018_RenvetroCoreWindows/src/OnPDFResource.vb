''' <summary>
''' Opens the application resource named by ResourceId through AppResources when the event fires,
''' but only after AcrobatHelper.CheckForAcrobat returns True; otherwise nothing is opened.
''' </summary>
<ComponentModel.DefaultProperty("AppResources")> _
Public Class OnPDFResource
    Implements Events.IEventHandler(Of EventArgs)

    Public AppResources As Renvetro.Core.AppResources.IAppResources
    Public ResourceId As String = Nothing

    Public Sub HandleEvent(ByVal Sender As Object, ByVal e As EventArgs) Implements Events.IEventHandler(Of EventArgs).HandleEvent
        Dim checkResult As Boolean = False
        If AcrobatHelper.CheckForAcrobat(Nothing, checkResult) Then
            AppResources.Go(Sender, ResourceId)
        End If
    End Sub
End Class
