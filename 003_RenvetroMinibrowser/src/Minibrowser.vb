' Hosts a WebBrowser control with a Back/Next/Home toolbar and keeps its own back/forward history
' instead of relying on the control's. The Navigating handler decides what happens to each
' top-level navigation. It can record the URL in History, run the action:home shortcut, pass
' off-site http/https links to the system browser (optionally resolved through the SOAP redirect
' service first), or cancel the navigation. LoadResource navigates and waits with LoadingResource
' set, so the toolbar-driven navigations that already moved HistoryIndex are not recorded a second
' time. DocumentCompleted then refreshes the button states from HistoryIndex.
Imports System.IO
Imports System.Windows.Forms
Imports System.Web.Services.Protocols
Imports System.Xml

Public Class Minibrowser

#Region "Declarations"
  ''' <summary>
  ''' When InterceptLinks is true this must be an absolute URI, because Navigating builds a Uri from
  ''' it and uses its host to tell internal pages from external ones.
  ''' </summary>
  Public HomeUrl As String
  ''' <summary>
  ''' Ordered visited URLs; HistoryIndex points at the current entry and anything after it is a
  ''' forward step.
  ''' </summary>
  Private History As New List(Of String)
  Private HistoryIndex As Integer = 0
  ''' <summary>
  ''' True only while LoadResource is waiting, so Navigating skips all history handling for
  ''' navigations it starts.
  ''' </summary>
  Private LoadingResource As Boolean = False
  ''' <summary>
  ''' Sent to the redirect service together with each external URL.
  ''' </summary>
  Public SerialNumber As String
  Public SupportRedirect As Boolean = True
  Public InterceptLinks As Boolean = True
  Private _ShowToolbar As Boolean = True
#End Region

  ''' <summary>
  ''' The setter pushes the value straight to the toolbar's visibility.
  ''' </summary>
  Public Property ShowToolbar() As Boolean
    Get
      Return _ShowToolbar
    End Get
    Set(ByVal value As Boolean)
      _ShowToolbar = value
      ToolStrip1.Visible = _ShowToolbar
    End Set
  End Property

#Region "Protected methods"
  ''' <summary>
  ''' Drops every forward entry after HistoryIndex, then appends Id and makes it current. Example:
  ''' History [A,B,C] with index 0, adding D removes C and B, leaving [A,D] with index 1. On an
  ''' empty list the loop runs from -1 down to 1, so it does not execute.
  ''' </summary>
  Protected Sub AddToHistory(ByVal Id As String)

    'remove poassible forward step
    For n As Integer = History.Count - 1 To HistoryIndex + 1 Step -1
      History.RemoveAt(n)
    Next

    'add current step und store index
    History.Add(Id)
    HistoryIndex = History.Count - 1
  End Sub
#End Region

#Region "Public methods"

  ''' <summary>
  ''' Blocks the caller by pumping the message queue every 10 ms until the control is no longer
  ''' busy. Other UI events, toolbar clicks included, can run during the wait.
  ''' </summary>
  Public Overridable Sub LoadResource(ByVal Id As String)
    LoadingResource = True

    'navigate
    WebBrowser1.Navigate(Id)

    'wait until (initial) navigation completed
    Do
      Application.DoEvents()
      System.Threading.Thread.Sleep(10)
    Loop While WebBrowser1.IsBusy

    LoadingResource = False
  End Sub

#End Region

#Region "Private methods"

  Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As WebBrowserDocumentCompletedEventArgs) _
      Handles WebBrowser1.DocumentCompleted

    'deactivate history buttons if neccessary
    BackToolStripButton.Enabled = HistoryIndex > 0
    NextToolStripButton.Enabled = HistoryIndex < History.Count - 1

  End Sub

  Private Sub WebBrowser1_Navigating(ByVal sender As Object, ByVal e As WebBrowserNavigatingEventArgs) _
      Handles WebBrowser1.Navigating

    'do not interfere with frames
    If Not String.IsNullOrEmpty(e.TargetFrameName) Then
      Exit Sub
    End If

    'do not manage history while loading resource from cache
    'or if InterceptLinks is set to false
    If LoadingResource Then

      'nop
    ElseIf Not InterceptLinks Then

      ' With interception off, every top-level navigation is allowed and recorded.
      AddToHistory(e.Url.ToString())

    ElseIf e.Url.Scheme.ToLower() = "action" AndAlso e.Url.LocalPath.ToLower() = "home" Then

      'special action homemangement
      OnHome()
      ' The pseudo-link action:home is never loaded itself; OnHome performs the navigation
      ' instead.
      e.Cancel = True

    Else

      'analyse target address
      'is it outside the home site?
      Dim UrlHome As New Uri(HomeUrl)
      ' Hosts are compared case-insensitively; any host other than HomeUrl's counts as external.
      If String.Compare(UrlHome.Host, e.Url.Host, True) <> 0 Then

        'open outside pages in external browser (with redirect if requested)
        'only http/https addresses are handed to the system
        If IsWebUrl(e.Url.ToString()) Then
          If SupportRedirect Then
            Try
              ' This is a synchronous SOAP call, and the UI waits for it; any failure shows a
              ' message box and opens nothing.
              Dim Target As String = GetRemoteUrl(e.Url.ToString())
              If IsWebUrl(Target) Then
                Process.Start(Target)
              End If
            Catch ex As Exception
              Minibrowser.ShowWebException(ex)
            End Try
          Else
            Process.Start(e.Url.ToString())
          End If
        End If
        ' External links are always cancelled inside the control, whether or not they were opened.
        e.Cancel = True

      Else

        'internal page - navigate unless binary content
        Dim Extension As String = Path.GetExtension(e.Url.ToString().ToLower())
        Dim AnchorPos As Integer = Extension.IndexOf("#"c)
        If AnchorPos >= 0 Then
          Extension = Extension.Substring(0, AnchorPos)
        End If
        Select Case Extension
          ' Only these extensions are recorded, so other internal pages load without affecting
          ' Back/Next.
          Case ".htm", ".html", ".pdf"

            'only manage history for html-pages
            AddToHistory(e.Url.ToString())

          Case Else

            'binary content
            Select Case e.Url.Scheme
              Case "http", "https"

                'http/https for binary content is OK
                'nop
              Case Else

                'only http links allowed, suppress weird links
                e.Cancel = True
            End Select

        End Select

      End If



    End If
  End Sub

  ''' <summary>
  ''' Returns true only for an absolute URI whose scheme is http or https; null, empty or relative
  ''' input returns false.
  ''' </summary>
  Private Shared Function IsWebUrl(ByVal Url As String) As Boolean
    Dim Target As Uri = Nothing
    If String.IsNullOrEmpty(Url) OrElse Not Uri.TryCreate(Url, UriKind.Absolute, Target) Then
      Return False
    End If
    Return Target.Scheme = Uri.UriSchemeHttp OrElse Target.Scheme = Uri.UriSchemeHttps
  End Function

  ''' <summary>
  ''' Returns the service's answer, or the original URL when the service returns null or empty.
  ''' </summary>
  Private Function GetRemoteUrl(ByVal Url As String) As String
    Dim Target As String

    Dim RedirectService As New Server_Redirect.Services()
    Target = RedirectService.GetUrl(Url, SerialNumber)

    If String.IsNullOrEmpty(Target) Then
      Target = Url
    End If

    Return Target

  End Function

  ''' <summary>
  ''' SOAP client faults show the Error/ErrorMessage text from the fault detail when present,
  ''' otherwise the exception message. Other SOAP fault codes get a generic text, and non-SOAP
  ''' exceptions get a connection hint plus e.Message.
  ''' </summary>
  Friend Shared Sub ShowWebException(ByVal e As Exception)

    If TypeOf e Is SoapException Then
      Dim SoapEx As SoapException = CType(e, SoapException)
      Select Case SoapEx.Code
        Case SoapException.ClientFaultCode
          Dim ErrorElement As XmlNode
          If SoapEx.Detail IsNot Nothing Then
            ErrorElement = SoapEx.Detail.SelectSingleNode("Error/ErrorMessage")
            If ErrorElement IsNot Nothing Then
              MessageBox.Show(ErrorElement.InnerText, "Invalid request to web server", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
              Exit Sub
            End If
          End If
          MessageBox.Show(SoapEx.Message, "Invalid request to web server", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        Case Else
          MessageBox.Show("An error occurred while trying to process your request. Please try again later.", _
            "Invalid request to web server", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      End Select
    Else
      MessageBox.Show("An error occurred while trying to communicate with the web server. " & _
        "Please make sure you have a working internet connection before trying again." & vbCrLf & vbCrLf & _
        "Details: " & e.Message, "Error connecting to web server", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End If

  End Sub

  Private Sub HomeToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
      Handles HomeToolStripButton.Click
    OnHome()
  End Sub

  Private Sub BackToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
      Handles BackToolStripButton.Click

    'reduce index
    HistoryIndex -= 1
    LoadResource(History(HistoryIndex))

  End Sub

  Private Sub NextToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
      Handles NextToolStripButton.Click

    'increase index
    HistoryIndex += 1
    LoadResource(History(HistoryIndex))
  End Sub

  ''' <summary>
  ''' AddToHistory keeps earlier entries and drops only forward ones before HomeUrl is appended. The
  ''' load is then flagged so Navigating does not append HomeUrl a second time.
  ''' </summary>
  Public Sub OnHome()

    'clear history
    AddToHistory(HomeUrl)
    LoadResource(HomeUrl)
  End Sub

#End Region

End Class
