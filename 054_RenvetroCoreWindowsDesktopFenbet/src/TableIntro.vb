' Shows an HTML description in a scrollable control. The Description property reads and writes the
' HTML of HtmlView1, and resizing that view updates the scroll area.
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Events
Imports Renvetro.Data
Imports Renvetro.Views.DNB
Imports Renvetro.Fact
Imports Renvetro.Expert
Imports Renvetro.Data.Fenbetix.FlowContent

#Region "Wizard user control"
Public Class TableIntro
    Private Sub HtmlView1_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HtmlView1.SizeChanged
        ' Keeps the scrollable area at least as tall as the view's bottom edge, with a minimum
        ' width of 200, so content below the visible area can still be reached.
        Me.AutoScrollMinSize = New Size(200, Me.HtmlView1.Bottom)
    End Sub
    Public Property Description() As String
        Get
            Return HtmlView1.Html
        End Get
        Set(ByVal Value As String)
            HtmlView1.Html = Value
        End Set
    End Property
End Class
#End Region
