''' <summary>
''' A comodity event handler wrapping a delegate
''' </summary>
''' <typeparam name="T"></typeparam>
''' <remarks></remarks>
Public Class DelegateEventHandler(Of T As EventArgs)
    Implements IEventHandler(Of T)

    Public Handler As EventHandler(Of T)

    Public Sub New()
    End Sub

    Public Sub New(ByVal Handler As EventHandler(Of T))
        Me.Handler = Handler
    End Sub

    ''' <summary>
    ''' Handler must be assigned before this is called, because the parameterless constructor leaves
    ''' it Nothing.
    ''' </summary>
    Public Sub HandleEvent(ByVal Sender As Object, ByVal e As T) Implements IEventHandler(Of T).HandleEvent
        Handler.Invoke(Sender, e)
    End Sub


End Class
