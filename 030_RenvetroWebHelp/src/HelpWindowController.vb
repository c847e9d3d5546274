' Shows help pages in one reusable browser window, using the local file when it exists and the
' remote address otherwise. Each Show method first creates the window if needed and then shows or
' activates it. It then navigates to that URL plus a fragment that selects contents, search, index
' or a topic. Closing the window drops the reference, and each navigation can be logged.
Imports Renvetro.Core.HelpSystem
Imports System.Windows.Forms
Imports Renvetro.Cdi
Public Class HelpWindowController
  Implements IHelpSystem

  Public Title As String = "Help"
  Private Offline As Boolean = True
  Private _LocalUrl As String
  Public Property LocalUrl() As String
    Get
      Return _LocalUrl
    End Get
    Set(ByVal value As String)
      _LocalUrl = value
      ' Re-evaluated on every assignment, so GetUrl picks LocalUrl only while this file exists.
      Offline = My.Computer.FileSystem.FileExists(LocalUrl)
    End Set
  End Property
  Public RemoteUrl As String
  Public WithEvents HelpWindow As HelpWindow
  Private Sub ShowWindow(ByVal Parent As Object)
    If HelpWindow Is Nothing Then HelpWindow = New HelpWindow
    HelpWindow.Text = Title
    If Not HelpWindow.Visible Then
      ' Climbs the Parent chain and stops at the first IWin32Window or non-Control, which becomes
      ' the owner.
      Do Until TypeOf Parent Is Control = False
        If TypeOf Parent Is IWin32Window Then Exit Do
        Parent = CType(Parent, Control).Parent
      Loop
      If TypeOf Parent Is IWin32Window Then
        HelpWindow.Show(CType(Parent, IWin32Window))
      Else
        HelpWindow.Show()
      End If
    Else
      HelpWindow.Activate()
    End If
  End Sub
  Private Function GetUrl() As String
    If Offline Then Return LocalUrl Else Return RemoteUrl
  End Function
  Public Sub ShowContents(ByVal Parent As Object) Implements Renvetro.Core.HelpSystem.IHelpSystem.ShowContents
    ShowWindow(Parent)
    ' Contents uses an empty name after the bar, for example "file#|".
    HelpWindow.WebBrowser1.Navigate(GetUrl() & "#|")

  End Sub

  Public Sub ShowFind(ByVal Parent As Object) Implements Renvetro.Core.HelpSystem.IHelpSystem.ShowFind
    ShowWindow(Parent)

    HelpWindow.WebBrowser1.Navigate(GetUrl() & "#|search")

  End Sub

  Public Sub ShowIndex(ByVal Parent As Object) Implements Renvetro.Core.HelpSystem.IHelpSystem.ShowIndex
    ShowWindow(Parent)
    HelpWindow.WebBrowser1.Navigate(GetUrl() & "#|index")

  End Sub

  Public Sub ShowTopic(ByVal Id As String, ByVal Parent As Object) Implements Renvetro.Core.HelpSystem.IHelpSystem.ShowTopic
    ShowWindow(Parent)
    HelpWindow.WebBrowser1.Navigate(GetUrl() & "#" & Id)

  End Sub

  Private Sub HelpWindow_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles HelpWindow.FormClosed
    ' A closed form cannot be shown again, so ShowWindow must build a new one.
    HelpWindow = Nothing
  End Sub

  Public CdiLogger As CdiLogger
  Private Sub HelpWindow_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles HelpWindow.Navigating

    ' The "Help" prefix is joined without a separator.
    If CdiLogger IsNot Nothing Then _
    CdiLogger.AddEntry("Help" + e.Url.OriginalString)


  End Sub

End Class
