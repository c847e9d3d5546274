Namespace Renvetro.Core.HelpSystem

    ''' <summary>
    ''' Shows the product's help. Parent is the window asking, or Nothing.
    ''' </summary>
    Public Interface IHelpSystem
        Sub ShowContents(ByVal Parent As Object)
        Sub ShowFind(ByVal Parent As Object)
        Sub ShowIndex(ByVal Parent As Object)
        Sub ShowTopic(ByVal Id As String, ByVal Parent As Object)
    End Interface

    ''' <summary>
    ''' Help from one help file or page at Url, shown through Windows Forms help.
    ''' </summary>
    Public Class HelpSystem
        Implements IHelpSystem

        Public Url As String

        Public Sub ShowContents(ByVal Parent As Object) Implements IHelpSystem.ShowContents
            System.Windows.Forms.Help.ShowHelp(TryCast(Parent, System.Windows.Forms.Control), Url, System.Windows.Forms.HelpNavigator.TableOfContents)
        End Sub

        Public Sub ShowFind(ByVal Parent As Object) Implements IHelpSystem.ShowFind
            System.Windows.Forms.Help.ShowHelp(TryCast(Parent, System.Windows.Forms.Control), Url, System.Windows.Forms.HelpNavigator.Find, "")
        End Sub

        Public Sub ShowIndex(ByVal Parent As Object) Implements IHelpSystem.ShowIndex
            System.Windows.Forms.Help.ShowHelpIndex(TryCast(Parent, System.Windows.Forms.Control), Url)
        End Sub

        Public Sub ShowTopic(ByVal Id As String, ByVal Parent As Object) Implements IHelpSystem.ShowTopic
            System.Windows.Forms.Help.ShowHelp(TryCast(Parent, System.Windows.Forms.Control), Url, Id)
        End Sub

    End Class

End Namespace
