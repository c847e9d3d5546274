Imports Renvetro.Views
Imports Xunit

''' <summary>
''' Drives a NavigationController with two or three views that record the keys they are told and can
''' cancel. A view raises Navigate to request an item. The controller tells the other views, and
''' only if none cancels does it make the item current and raise Navigated. The tests pin down the
''' order: Navigated's handler still sees the old CurrentId, and a cancelling view stops the views
''' after it from being told.
''' </summary>
Public Class NavigationControllerTests

    ' A view that records what it was told and may refuse to be left.
    Private Class TestView
        Implements IView
        Public Event Navigate As NavigateDelegate Implements INavigator.Navigate
        Public Told As New List(Of String)
        Public Refuse As Boolean

        Public Sub RequestNavigation(ByVal key As String)
            RaiseEvent Navigate(Me, New NavigationEventArgs(key, Nothing, "Title " & key))
        End Sub

        Public Sub NavigationHandler(ByVal Sender As Object, ByVal EventArgs As NavigationEventArgs) Implements INavigationObserver.NavigationHandler
            Told.Add(EventArgs.Key)
            If Refuse Then EventArgs.Cancel = True
        End Sub

        Public Property Commands As CommandCollection Implements IView.Commands
    End Class

    <Fact>
    Public Sub ViewRequestReachesOtherViewsAndMoves()
        Dim controller As New NavigationController
        Dim outline As New TestView, editor As New TestView
        controller.Add(outline)
        controller.Add(editor)
        Dim navigated As New List(Of String)
        AddHandler controller.Navigated, Sub(s, e) navigated.Add(e.Key & "/" & controller.CurrentId)

        outline.RequestNavigation("2.1")

        ' The requesting view is not told of its own request.
        Assert.Empty(outline.Told)
        Assert.Equal({"2.1"}, editor.Told.ToArray())
        ' CurrentId is still empty while Navigated is raised, so the handler writes "2.1/" and not
        ' "2.1/2.1".
        Assert.Equal({"2.1/"}, navigated.ToArray())
        Assert.Equal("2.1", controller.CurrentId)
        Assert.Equal("Title 2.1", controller.CurrentTitle)

        ' Asking again for the current item does nothing.
        controller.OnNavigate(New NavigationEventArgs("2.1"))
        ' Still one entry for editor: a key equal to CurrentId is ignored.
        Assert.Single(editor.Told)
    End Sub

    <Fact>
    Public Sub CancelingViewKeepsCurrentItem()
        Dim controller As New NavigationController
        Dim first As New TestView, refusing As New TestView, last As New TestView
        controller.Add(first)
        controller.Add(refusing)
        controller.Add(last)
        ' Makes "1" current before refusal is turned on, so all three views hear it.
        controller.OnNavigate(New NavigationEventArgs("1"))
        refusing.Refuse = True
        Dim navigatedCount As Integer
        AddHandler controller.Navigated, Sub(s, e) navigatedCount += 1

        Dim args As New NavigationEventArgs("2")
        controller.OnNavigate(args)

        Assert.True(args.Cancel)
        Assert.Equal("1", controller.CurrentId)
        Assert.Equal(0, navigatedCount)
        ' last heard only "1": refusing was added before it, and the cancel kept "2" from reaching
        ' it.
        Assert.Equal({"1"}, last.Told.ToArray())
    End Sub

End Class
